/*
 * Shows the application settings dialog and, when the language chosen in the first general option
 * differs from the starting language, places a restart button in that option's right-hand content
 * area. On load the view takes its view model and the first item's combo model, gives the combo a
 * default selection, subscribes to its changes and finds the content panel. The restart button
 * saves the configuration and then restarts through MainWindowHelper.
 */
using System.Windows;
using System.Windows.Controls;
using BrabeTia.Desktop.Behaviors;
using BrabeTia.MvvmApp.Models.ListModels;
using GaltaLio.Domain.Localization;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.Attributes;
using VALNOTEC.Config.Two.Desktop.Controls;
using VALNOTEC.Config.Two.Desktop.Utils;
using VALNOTEC.Config.Two.Desktop.ViewModels;
using MahApps.Metro.Controls;
using MvvmCross.Platforms.Wpf.Views;


namespace VALNOTEC.Config.Two.Desktop.Views
{
    [Dialog]
    public partial class ApplicationSettingsDesktopView : MvxWpfView
    {
        private ContentControl _rightPanel;
        private readonly Button _restartButton;
        private ComboBoxListItemModel _languageComboModel;
        private ApplicationSettingsDesktopViewModel viewModel;
        public ApplicationSettingsDesktopView()
        {
            InitializeComponent();

            _restartButton = new Button()
            {
                Content = Resource.Restart,
                Style = Application.Current.FindResource("ButtonFlat") as Style,
                Margin = new Thickness(5, 0, 0, 0)
            };
            _restartButton.Click += OnRestartButton;

            Loaded += ApplicationSettingsView_Loaded;
        }

        private void ApplicationSettingsView_Loaded(object sender, RoutedEventArgs e)
        {
            viewModel = DataContext as ApplicationSettingsDesktopViewModel;
            _languageComboModel = GeneralOptionsList.Items[0] as ComboBoxListItemModel;

            // When nothing real is selected (null, or the placeholder text shown for an empty
            // list), the first combo item is chosen, or the view model's starting language when
            // the list is empty.
            if (_languageComboModel.SelectedItem == null ||
                _languageComboModel.SelectedItem as string == _languageComboModel.EmptyListText)
            {
                _languageComboModel.SelectedItem = _languageComboModel.ComboBoxItems.Count > 0
                    ? _languageComboModel.ComboBoxItems[0]
                    : viewModel.StartingLanguage;
            }

            _languageComboModel.ChangeStateAction += OnLanguageChanged;

            // The first ContentControl found below the first item's container becomes the restart
            // button's host; OnLanguageChanged only works after this Loaded handler has run.
            var listItem = GeneralOptionsList.ItemContainerGenerator.ContainerFromIndex(0);
            _rightPanel = BehaviorHelper
                .VisualDownwardSearch<ContentControl>(listItem, true);
        }

        private void OnLanguageChanged()
        {
            // Choosing the starting language again clears the panel, so the button appears only
            // while the selection differs from it.
            bool isStartingLanguage = viewModel.StartingLanguage == _languageComboModel.SelectedItem as Language;

            if (_rightPanel != null && _rightPanel.Name == "RightContentElement")
                _rightPanel.Content = isStartingLanguage ? null : _restartButton;
        }

        private void OnRestartButton(object sender, RoutedEventArgs e)
        {
            // Saving happens before the restart call.
            viewModel.SaveConfigurationCommand();

            MainWindowHelper.Restart(this);
        }
    }
}
