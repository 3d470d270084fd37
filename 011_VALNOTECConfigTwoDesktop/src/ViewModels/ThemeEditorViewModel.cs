/*
 * Dialog view model that edits, at runtime, the colour brushes of the single merged theme resource
 * dictionary. LoadBrushes wraps each dictionary entry in a ThemeBrush, renaming "MaterialDesign"
 * to "Base_", and sorts the list by name. SaveCommand writes the brushes back under the reverse
 * name and publishes ThemeChangedMessage, and every colour change triggers it after a one-second
 * delay. Brushes can be exported to XML, and an XML import replaces brushes whose names already
 * exist. FilterText narrows a separate filtered list, and sample controls and device observables
 * give a live preview.
 */
using BrabeTia.Desktop.Models;
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.ViewModels;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Device.CpxDevice.Models;
using GaltaLio.Domain.Device.WirelessModule;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Factories;
using GaltaLio.Resources;
using GaltaLio.Services;
using MvvmCross;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Media;
using System.Xml.Serialization;

namespace VALNOTEC.Config.Two.Desktop.ViewModels
{
    public class ThemeEditorViewModel : BaseDialogViewModel, IThemeEditorViewModel
	{
		private ObservableCollection<ThemeBrush> _themeBrushes;
		private ICollection<ListItemModel> _generalOptionsGroup;
		private ObservableCollection<object> _exampleViewModels;
		private string _filterText;

		private readonly TextListItemModel _textBox;
		private readonly PasswordTextListItemModel _passwordBox;
		private readonly ComboBoxListItemModel _comboBox;
		private readonly CheckableListItemModel _checkBox;
		private readonly SliderListItemModel _slider;
		private readonly LabelListItemModel _label;

		/// <summary>
		/// Cpx300w instance that owns the wired-output preview created in Initialize.
		/// </summary>
		private readonly IDevice DefaultDevice;

		private ResourceDictionary themesResource;

		private readonly IWindowsDialogService _windowsDialogService;
		private readonly IWirelessDeviceService _wirelessDeviceService;

		private readonly string[] xmlFilters = new string[]
		{
			"Xml files (*.xml)|*.xml"
		};

		/// <summary>
		/// Both services come from the MvvmCross container, so they must be registered before this
		/// view model is constructed, or Resolve throws.
		/// </summary>
		public ThemeEditorViewModel()
		{
			_textBox = new TextListItemModel(31);
			((ListItemModel)_textBox).Text = "Text box";

			_passwordBox = new PasswordTextListItemModel(31);
			((ListItemModel)_passwordBox).Text = "Password box";
			_passwordBox.CanPeek = true;

			_comboBox = new ComboBoxListItemModel();
			((ListItemModel)_comboBox).Text = "Combo box";
			_comboBox.ComboBoxItems = new List<object>() { "elem 1", "elem 2", "elem 3", "elem 4" };

			_checkBox = new CheckableListItemModel();
			((ListItemModel)_checkBox).Text = "Check box";

			// Preview slider covering 1 to 255, starting at 45 and moving 15 per large step.
			_slider = new SliderListItemModel
			{
				Text = "Slider",
				Min = 1,
				Max = 255,
				Value = 45,
				LargeChange = 15
			};

			_label = new LabelListItemModel
			{
				Header = "Label header"
			};
			((ListItemModel)_label).Text = "Label text";

			DefaultDevice = new Cpx300w();

			_windowsDialogService = Mvx.IoCProvider.Resolve<IWindowsDialogService>();
			_wirelessDeviceService = Mvx.IoCProvider.Resolve<IWirelessDeviceService>();
		}

		public ObservableCollection<ThemeBrush> ThemeBrushes
		{
			get => _themeBrushes;
			set => SetProperty(ref _themeBrushes, value);
		}

		/// <summary>
		/// This property raises no notification itself, so each setter call site raises
		/// PropertyChanged by hand.
		/// </summary>
		public ObservableCollection<ThemeBrush> FilteredThemeBrushes
		{
			get;
			set;
		}

		public ICollection<ListItemModel> GeneralOptionsGroup
		{
			get => _generalOptionsGroup;
			set => SetProperty(ref _generalOptionsGroup, value);
		}

		public ObservableCollection<object> ExampleViewModels
		{
			get => _exampleViewModels;
			set => SetProperty(ref _exampleViewModels, value);
		}

		public string FilterText
		{
			get => _filterText;
			set
			{
				// Ignoring null keeps value.ToLower() below from throwing.
				if (value == null)
					return;

				SetProperty(ref _filterText, value);

				// The match is a case-insensitive substring test on the name or the colour text.
				// For example, "base" matches every name that came from a "MaterialDesign" key.
				// The source is _themeBrushes, so this only works after Initialize has created the
				// list.
				FilteredThemeBrushes = new ObservableCollection<ThemeBrush>(_themeBrushes.Where(e => e.Name.ToLower().Contains(value.ToLower()) || e.Color.ToString().ToLower().Contains(value.ToLower())));

				RaisePropertyChanged(() => FilteredThemeBrushes);
			}
		}

		public override string Title => Resource.ThemeEditor;

		public override Task Initialize()
		{
			ThemeBrushes = new ObservableCollection<ThemeBrush>();
			ThemeBrushes.CollectionChanged += (s, e) => RaisePropertyChanged(() => ThemeBrushes);

			// A wireless device instance for a fixed id, used only to build the wireless-input
			// preview below.
			var device = _wirelessDeviceService.GetDeviceInstance(17895697u);

			var examples = new object[]
			{
				new CpxWiredInputObservable(InputFactory.GetCpxWiredInput(6)),
				new CpxWiredOutputObservable(DefaultDevice, OutputFactory.GetCpxWiredOutput(1)),
				new CpxPartitionObservable(PartitionFactory.GetPartition(3)),
				WirelessInputObservableFactory.GetWirelessInputObservable(InputFactory.GetWirelessInput(device))
			};

			ExampleViewModels = new ObservableCollection<object>(examples);
			ExampleViewModels.CollectionChanged += (s, e) => RaisePropertyChanged(() => ExampleViewModels);

			// Brushes are also reloaded in ViewAppearing, so the list reflects the dictionary each
			// time the view is shown.
			LoadBrushes();

			InitializeGroups();

			return base.Initialize();
		}

		private void InitializeGroups()
		{
			GeneralOptionsGroup = new List<ListItemModel>()
			{
				_textBox,
				_passwordBox,
				_comboBox,
				_checkBox,
				_slider,
				_label
			};
		}

		public override void ViewAppearing()
		{
			base.ViewAppearing();

			LoadBrushes();

			// Each appearance resets the filtered list to all brushes, while FilterText keeps its
			// last value.
			FilteredThemeBrushes = _themeBrushes;
			RaisePropertyChanged(() => FilteredThemeBrushes);
		}

		public void FromFileCommand()
		{
			var path = _windowsDialogService.GetPathToFileOpen(xmlFilters, "xml");

			if (path == null)
				return;

			try
			{
				var serializer = new XmlSerializer(typeof(List<ThemeBrushSerializable>));
				using (var fs = File.OpenRead(path))
				{
					var themes = serializer.Deserialize(fs) as List<ThemeBrushSerializable>;

					// Select is lazy, so each brush is built and gets its ColorChanged handler
					// only when the foreach below enumerates it. An invalid colour string throws
					// there and lands in the catch block.
					var themeBrushes = themes.Select(t =>
					{
						var brush = new ThemeBrush
						{
							Name = t.Name,
							Brush = new SolidColorBrush((Color)ColorConverter.ConvertFromString(t.Color))
						};
						brush.ColorChanged += OnColorChanged;

						return brush;
					});

					foreach (var brush in themeBrushes)
					{
						// Only names already present are replaced, and names missing from the
						// current theme are dropped. Re-sorting afterwards puts the appended
						// replacements back in name order.
						var sameBrush = ThemeBrushes.FirstOrDefault(b => b.Name == brush.Name);

						if (sameBrush != null)
						{
							ThemeBrushes.Remove(sameBrush);
							ThemeBrushes.Add(brush);
						}
					}

					ThemeBrushes = SortCollection(ThemeBrushes);
				}

				// Applies the imported colours to the live resource dictionary right away.
				SaveCommand();
			}
			catch (Exception ex)
			{
				_messenger.Publish(new BrabeTia.MvvmApp.Messages.SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(ex.Message)));
			}
		}

		public void ToFileCommand()
		{
			var path = _windowsDialogService.GetPathToFileSave(xmlFilters, "xml");

			if (path == null)
				return;

			XmlSerializer serializer = new XmlSerializer(typeof(List<ThemeBrushSerializable>));
			var themeBrushesSerializable = ThemeBrushes.Select(t => new ThemeBrushSerializable
			{
				Name = t.Name,
				Color = t.Color.ToString()
			}).ToList();

			// File.Create overwrites an existing file at the chosen path.
			using (FileStream fs = File.Create(path))
				serializer.Serialize(fs, themeBrushesSerializable);
		}

		public void SaveCommand()
		{
			// themesResource is null when LoadBrushes found no matching dictionary, and then
			// nothing is written.
			if (this.themesResource == null)
				return;

			foreach (var brush in ThemeBrushes)
			{
				// Reverses the rename done in LoadBrushes. For example, "Base_Background" is
				// written back to key "MaterialDesignBackground".
				var resourceName = brush.Name.Replace("Base_", "MaterialDesign");
				themesResource[resourceName] = brush.Brush;
			}

			_messenger.Publish(new ThemeChangedMessage(this));
		}

		/// <summary>
		/// Each change starts its own one-second delay, so several quick edits lead to several full
		/// saves, each about a second after its change.
		/// </summary>
		private async void OnColorChanged(object sender, EventArgs e)
		{
			await Task.Delay(1000);
			SaveCommand();
		}

		private void LoadBrushes()
		{
			var themeBrushes = new ObservableCollection<ThemeBrush>();

			// Only dictionaries with a Source are considered, and the regex looks for
			// "/BrabeTia.Desktop;component/Themes/Theme" in it. SingleOrDefault gives null when
			// none match and throws when more than one does.
			themesResource = Application.Current.Resources.MergedDictionaries.Where(rd => rd.Source != null).SingleOrDefault(rd => Regex.Match(rd.Source.OriginalString, @"(\/BrabeTia.Desktop;component\/Themes\/)((Theme))").Success);

			if (themesResource == null)
				return;

			foreach (var key in themesResource.Keys)
			{
				// Keys are cast to string, so a non-string key throws. A value that is not a
				// SolidColorBrush becomes a null Brush through "as".
				var resourceName = ((string)key).Replace("MaterialDesign", "Base_");
				var brush = new ThemeBrush
				{
					Name = resourceName,
					Brush = themesResource[key] as SolidColorBrush
				};
				brush.ColorChanged += OnColorChanged;
				themeBrushes.Add(brush);
			}

			ThemeBrushes = SortCollection(themeBrushes);
		}

		/// <summary>
		/// Returns a new collection ordered by Name with the default string comparer, and leaves
		/// the input unchanged.
		/// </summary>
		private ObservableCollection<ThemeBrush> SortCollection(ObservableCollection<ThemeBrush> brushes) =>
			new ObservableCollection<ThemeBrush>(brushes.OrderBy(e => e.Name));
	}
}
