/*
 * Presents one wired transmitter line that can act as either an input or an output, keeping a
 * child view model for each role and forwarding ordering, search, context update and disposal to
 * whichever role is active. A role combo box and a line-number combo box drive changes. Switching
 * role moves the line's observable between the device's wired input and output lists, and clears
 * any partition arming that used the input. Renumbering writes the new id into both children.
 * Initialize must run before any member that reads the children.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Outputs;
using GaltaLio.Factories;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Utils;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
	public class WiredInputOutputTransmitterViewModel : BaseViewModel, ISearchViewModel, IContextUpdater, IOrderedViewModel<uint>, IGroupedModel, IContextDisposableViewModel
	{
		#region Private fields

		private WiredOutputTransmitterViewModel _wiredOutputViewModel;
		private WiredInputTransmitterViewModel _wiredInputViewModel;
		/// <summary>
		/// Backing field for the active role; false means the input child is active, true means the
		/// output child.
		/// </summary>
		private bool _lineRoleIsOutput;
		private GroupListItemModel _generalOptionsGroup = new GroupListItemModel { Text = Resource.Line };
		private ModelGroup _group = new ModelGroup
		{
			GroupId = 6L,
			GroupTitle = Functions.EnumDescriptionToString(GroupType.InputOutput)
		};
		private readonly ComboBoxListItemModel _currentLineRole;
		private readonly ComboBoxListItemModel _currentLineNumber;
		/// <summary>
		/// True while Initialize runs, so combo-box callbacks and SetRole leave the device context
		/// untouched.
		/// </summary>
		private bool _initializing;

		private readonly IDataContext _context;

		#endregion

		#region Events

		public event Action Reorder;
		public event Action<short> ArmingPartitionChanged;
		public event Action<WiredInputOutputTransmitterViewModel> RoleChanged;

		#endregion

		#region Constructors and destructors

		public WiredInputOutputTransmitterViewModel(IDataContext context)
		{
			// Item order matters: index 0 is Input and index 1 is Output, which OnRoleChange and
			// Initialize rely on.
			_currentLineRole = new ComboBoxListItemModel
			{
				Text = Resource.Role,
				ComboBoxItems = new List<object>
				{
					Resource.Input,
					Resource.Output
				}
			};

			_currentLineNumber = new ComboBoxListItemModel
			{
				Text = Resource.OrderNumber,
				Info = Resource.IsEqualToInputNumber
			};

			_context = context;
			GeneralOptionsGroup.Items = new List<ListItemModel>
			{
				_currentLineRole,
				_currentLineNumber
			};

			_currentLineRole.ChangeStateAction += OnRoleChange;
		}

		#endregion

		#region Properties

		public WiredOutputTransmitterViewModel WiredOutputViewModel
		{
			get => _wiredOutputViewModel;
			set => SetProperty(ref _wiredOutputViewModel, value);
		}

		public WiredInputTransmitterViewModel WiredInputViewModel
		{
			get => _wiredInputViewModel;
			set => SetProperty(ref _wiredInputViewModel, value);
		}

		/// <summary>
		/// Both keys come from whichever child matches the current role, so they change when the
		/// role flips.
		/// </summary>
		public uint OrderKey => !LineRoleIsOutput
			? _wiredInputViewModel.OrderKey
			: _wiredOutputViewModel.OrderKey;

		public int Id => !LineRoleIsOutput
			? _wiredInputViewModel.Input.Id
			: _wiredOutputViewModel.Output.Id;

		public bool LineRoleIsOutput
		{
			get => _lineRoleIsOutput;
			set
			{
				// SetRole runs before the field is stored, and it runs even when the value is
				// unchanged.
				SetRole(value);
				SetProperty(ref _lineRoleIsOutput, value);
			}
		}

		public GroupListItemModel GeneralOptionsGroup
		{
			get => _generalOptionsGroup;
			set => SetProperty(ref _generalOptionsGroup, value);
		}

		public override string Title => FormatTitle();

		public ModelGroup Group
		{
			get => _group;
			set => SetProperty(ref _group, value);
		}

		#endregion


		/// <summary>
		/// Ignores changes made during Initialize. If the input is the arming input of a partition,
		/// the user is asked to confirm. On Cancel the combo box is set back to Input with this
		/// handler detached, so the reset does not re-enter. Otherwise the role is applied and
		/// listeners are notified.
		/// </summary>
		private async void OnRoleChange()
		{
			if (_initializing) return;

			var newRoleIsOutput = _currentLineRole.SelectedIndex > 0;
			if (newRoleIsOutput != _lineRoleIsOutput)
			{
				var assignedArmingPartition = _context.TransmitterObservableDevice.Partitions.OfType<PartitionTransmitterObservable>()
					.Where(p => p.ArmingInput?.Id == WiredInputViewModel.Input.Id).FirstOrDefault();
				if (assignedArmingPartition != null)
				{
					var confirm = DialogAssistant.AskUser(DialogType.LineRoleChanging, assignedArmingPartition.DisplayName);
					var result = await _navigationService.Navigate<DialogResult>(confirm);
					if (result == DialogResult.Cancel)
					{
						_currentLineRole.ChangeStateAction -= OnRoleChange;
						_currentLineRole.SelectedItem = _currentLineRole.ComboBoxItems[0];
						_currentLineRole.ChangeStateAction += OnRoleChange;
						return;
					}
				}

				LineRoleIsOutput = newRoleIsOutput;
				RoleChanged?.Invoke(this);
				_messenger.Publish(new TransmitterLinesChangedMessage(this) { IsRoleChanged = true });
			}
		}

		/// <summary>
		/// Children are built through the IoC container. When no observable is given, defaults are
		/// created for the id. Selecting the combo item triggers OnRoleChange, but the
		/// _initializing flag makes it return at once.
		/// </summary>
		public void Initialize(short id, WiredInputTransmitterObservable observableInput = null, WiredOutputTransmitterObservable observableOutput = null, bool roleIsOutput = false)
		{
			_initializing = true;
			observableInput = observableInput ?? GetDefaultInput(id);
			WiredInputViewModel = Mvx.IoCProvider.IoCConstruct<WiredInputTransmitterViewModel>();
			WiredInputViewModel.Initialize(observableInput);

			observableOutput = observableOutput ?? GetDefaultOutput(id);
			WiredOutputViewModel = Mvx.IoCProvider.IoCConstruct<WiredOutputTransmitterViewModel>();
			WiredOutputViewModel.Initialize(observableOutput);

			var index = roleIsOutput ? 1 : 0;
			_currentLineRole.SelectedItem = _currentLineRole.ComboBoxItems[index];
			// While _initializing is set, SetRole only updates the number hint and does not touch
			// the context lists.
			LineRoleIsOutput = roleIsOutput;
			_initializing = false;
		}

		/// <summary>
		/// Builds a fresh input with one unassigned (false) entry per device partition; for
		/// example, 3 partitions give keys 0, 1 and 2.
		/// </summary>
		private WiredInputTransmitterObservable GetDefaultInput(short id)
		{
			var device = _context.CurrentContext;
			var observable = InputFactory.GetTransmitterWiredInput(id);
			for (short pId = 0; pId < device.Counts.Partitions; pId++)
			{
				observable.Partitions.Add(pId, false);
			}

			return new WiredInputTransmitterObservable(_context.CurrentContext, observable);
		}

		private WiredOutputTransmitterObservable GetDefaultOutput(short id)
		{
			var output = OutputFactory.GetTransmitterWiredOutput((ushort) id);
			return new WiredOutputTransmitterObservable(_context.CurrentContext, output);
		}

		/// <summary>
		/// Only the observable of the active role is registered; the other child stays outside the
		/// device lists.
		/// </summary>
		public void AddToContext()
		{
			if (LineRoleIsOutput)
				_context.ObservableDevice.WiredOutputs.Add(WiredOutputViewModel.Output);
			else
				_context.ObservableDevice.WiredInputs.Add(WiredInputViewModel.Input);
		}

		private void SetRole(bool newRoleIsOutput)
		{
			var outputObservable = WiredOutputViewModel.Output;
			var inputObservable = WiredInputViewModel.Input;
			if (newRoleIsOutput)
			{
				if (!_initializing)
				{
					// Partition links are cleared before the input leaves the context, so the
					// partition cleanup still sees it in WiredInputs.
					DisconnectPartitionsFor(inputObservable);
					_context.ObservableDevice.WiredOutputs.Add(outputObservable);
					_context.ObservableDevice.WiredInputs.Remove(inputObservable);
				}
				_currentLineNumber.Info = Resource.IsEqualToOutputNumber;
			}
			else
			{
				if (!_initializing)
				{
					_context.ObservableDevice.WiredInputs.Add(inputObservable);
					_context.ObservableDevice.WiredOutputs.Remove(outputObservable);
				}
				_currentLineNumber.Info = Resource.IsEqualToInputNumber;
			}
		}

		private void DisconnectPartitionsFor(WiredInputTransmitterObservable inputObservable)
		{
			var partitionsWithArming = _context.TransmitterObservableDevice.Partitions.OfType<PartitionTransmitterObservable>()
				.Where(p => p.ArmingInput != null).ToArray();

			// Replaces the dictionary with a new one that has the same partition keys, all set to
			// false.
			KeyValuePair<short, bool>[] kvNewPartitions = inputObservable.Partitions.Select(kv => new KeyValuePair<short, bool>(kv.Key, false)).ToArray();
			Dictionary<short, bool> newPartitions = kvNewPartitions.ToDictionary(k => k.Key, v => v.Value);
			inputObservable.Partitions = newPartitions;

			foreach (var partition in partitionsWithArming)
			{
				// Only partitions armed by this line's input id are detached; each one also has
				// every device unlinked and raises ArmingPartitionChanged.
				if (partition.ArmingInput.Id != inputObservable.Id)
				{
					continue;
				}

				partition.ArmingInput = null;
				DisconnectDevicesForPartition(partition.Id);
				ArmingPartitionChanged?.Invoke(partition.Id);
			}
		}

		/// <summary>
		/// Dictionary indexer assignment adds the key when it is missing, so each input ends up
		/// with an explicit false for this partition.
		/// </summary>
		public void DisconnectDevicesForPartition(short id)
		{
			foreach (var input in _context.ObservableDevice.WiredInputs)
			{
				input.Partitions[id] = false;
			}

			WiredInputViewModel.Input.Partitions[id] = false;
		}

		private string FormatTitle()
		{
			return Resource.LineNameTemplate.Replace("{0}", $"{Id + 1}");
		}

		/// <summary>
		/// The combo box shows 1-based numbers and ids are 0-based. Example: selecting 5 while
		/// OrderKey is 2 gives old number 3, so both ids become 4 and Reorder fires. Writing both
		/// children keeps input and output numbers equal whichever role is active.
		/// </summary>
		private void UpdateLineNumber()
		{
			if (_currentLineNumber.ComboBoxItems.Count == 0 || _currentLineNumber.SelectedItemObservable == null)
				return;

			var newNumber = Convert.ToInt32(_currentLineNumber.SelectedItemObservable);
			var oldNumber = OrderKey + 1;
			if (oldNumber != newNumber)
			{
				WiredOutputViewModel.Output.Id = (ushort)(newNumber - 1);
				WiredInputViewModel.Input.Id = (short)(newNumber - 1);

				Reorder?.Invoke();
				_messenger.Publish(new TransmitterLinesChangedMessage(this) { OldId = (int)oldNumber, NewId = newNumber });
			}
		}

		/// <summary>
		/// Offers every number from 1 to the bidirectional line count that is not taken by another
		/// wired input or output, and keeps this line's own number. Example: count 4, used ids {0,
		/// 2} and own Id 2 give [2, 3, 4].
		/// </summary>
		private void UpdateLineNumberList()
		{
			var observableDevice = _context.ObservableDevice;
			var startAt = 0;
			var endAt = startAt + observableDevice.Counts.BidirectionalInputsOutputs;
			var result = new List<object>(endAt);

			// Lazy query, re-evaluated on each Any call inside the loop.
			var ids = _context.ObservableDevice.WiredOutputs.Select(wo => (int)wo.Id)
				.Concat(_context.ObservableDevice.WiredInputs.Select(wi => (int)wi.Id));

			for (var id = startAt; id < endAt; id++)
			{
				if (ids.Any(usedId => usedId == id) && Id != id)
					continue;

				result.Add(id + 1);
			}
			// Detaching the handler stops the item replacement from being treated as a user
			// renumbering.
			_currentLineNumber.ChangeStateAction -= UpdateLineNumber;
			_currentLineNumber.ComboBoxItems = result;
			_currentLineNumber.ChangeStateAction += UpdateLineNumber;

			// Selects this line's own number, or null when it is not in the list.
			_currentLineNumber.SelectedItem = _currentLineNumber.ComboBoxItems.FirstOrDefault(o => Convert.ToInt32(o) == Id + 1);
		}

		public override void ViewAppearing()
		{
			base.ViewAppearing();
			// The number list is rebuilt on every appearance because other lines may have taken or
			// freed numbers in the meantime.
			UpdateLineNumberList();
			if (LineRoleIsOutput)
			{
				_wiredOutputViewModel.ViewAppearing();
			}
			else
			{
				_wiredInputViewModel.ViewAppearing();
			}
		}

		public void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
		{
			if (LineRoleIsOutput)
			{
				_wiredOutputViewModel.Search(sender, message, searchedElementGroup);
			}
			else
			{
				_wiredInputViewModel.Search(sender, message, searchedElementGroup);
			}
		}

		public void UpdateContext(GaltaLio.Domain.Device.IDevice device, bool validates = true)
		{
			if (LineRoleIsOutput)
			{
				_wiredOutputViewModel.UpdateContext(device, validates);
			}
			else
			{
				_wiredInputViewModel.UpdateContext(device, validates);
			}
		}

		public void ContextDispose()
		{
			if (LineRoleIsOutput)
			{
				_wiredOutputViewModel.ContextDispose();
			}
			else
			{
				_wiredInputViewModel.ContextDispose();
			}
		}
	}
}
