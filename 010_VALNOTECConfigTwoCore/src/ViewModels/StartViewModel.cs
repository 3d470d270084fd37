/*
 * Start screen model exposing three buttons (new, open and read configuration) with icons and
 * localized text. Each button carries a view-model type. Pressing a button finds the matching
 * entry among the main view model's device right-menu models and makes it the main content.
 */
using BrabeTia.MvvmApp.Models.ListModels;
using GaltaLio.DataContext;
using VALNOTEC.Config.Two.Core.Utils;
using System.Collections.Generic;
using System.Linq;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class StartViewModel : BrabeTia.MvvmApp.ViewModels.BaseViewModel
    {
        private readonly MainViewModel _mainViewModel;
        private readonly IDataContext _context;
        private IEnumerable<StartViewButtonModel> _startButtons;
        public IEnumerable<StartViewButtonModel> StartButtons
        {
            get => _startButtons;
            set => SetProperty(ref _startButtons, value);
        }

        public string LogoImageName { get; }

        /// <summary>
        /// Defaults to the app name constant but can be reassigned.
        /// </summary>
        public override string Title { get; set; } = Constants.AppName;

        public StartViewModel(MainViewModel mainViewModel, IDataContext context)
        {
            _mainViewModel = mainViewModel;
            _context = context;
            LogoImageName = "VALNOTECConfig2_Horizontal";
            InitializeButtons();
        }

        private void InitializeButtons()
        {
            // RightMenuModel may name an interface, as it does for opening a configuration, since
            // matching uses IsInstanceOfType.
            StartButtons = new List<StartViewButtonModel>
            {
                new StartViewButtonModel {RightMenuModel = typeof(NewConfigurationViewModel), IconName = "Plus", Text = GaltaLio.Resources.Resource.NewConfiguration},
                new StartViewButtonModel {RightMenuModel = typeof(ConfigurationViewModels.IOpenConfigurationViewModel), IconName = "FolderDownload", Text = GaltaLio.Resources.Resource.OpenDots},
                new StartViewButtonModel {RightMenuModel = typeof(ReadConfigurationViewModel), IconName = "ArrowCollapseDown", Text = GaltaLio.Resources.Resource.ReadConfiguration}
            };
        }

        public void StartButtonCommand(StartViewButtonModel selectedButton)
        {
            // Entries without content are skipped. First throws InvalidOperationException if no
            // entry's content is of the button's type, and the earliest match wins when several
            // are.
            var menuModel = _mainViewModel.RightMenuModelsDevice.Where(b => b.Content != null)
                .First(b => selectedButton.RightMenuModel.IsInstanceOfType(b.Content));
            _mainViewModel.SetContentCommand(menuModel);
        }
    }
}
