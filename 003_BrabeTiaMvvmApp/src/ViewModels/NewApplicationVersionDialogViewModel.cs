/*
 * Update offer dialog that reads the current and available versions once at construction. It can
 * run the update while exposing progress and failure flags for the view, or record this version as
 * skipped and close.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    using GaltaLio.Resources;
    using GaltaLio.Services;

    public class NewApplicationVersionDialogViewModel : BaseDialogViewModel
    {
        private string _currentVersion;
        public string CurrentVersion
        {
            get { return _currentVersion; }
            set { SetProperty(ref _currentVersion, value); }
        }

        private string _newVersion;
        public string NewVersion
        {
            get { return _newVersion; }
            set { SetProperty(ref _newVersion, value); }
        }

        private bool _isUpdating;
        public bool IsUpdating
        {
            get { return _isUpdating; }
            set { SetProperty(ref _isUpdating, value); }
        }

        private bool _showError;
        public bool ShowError
        {
            get { return _showError; }
            set { SetProperty(ref _showError, value); }
        }

        private readonly IUpdateService _updateService;

        public NewApplicationVersionDialogViewModel(IApplicationService applicationService, IUpdateService updateService)
        {
            _updateService = updateService;
            CurrentVersion = applicationService.GetVerion();
            NewVersion = updateService.GetAvaliableVersion();
            IsUpdating = false;
            Title = Resource.NewApplicationVersionIsAvailable;
        }

        public async void UpdateCommand()
        {
            // IsUpdating drops repeated presses while an update is being awaited.
            if (!IsUpdating)
            {
                // The previous error is cleared before each attempt. A false result sets
                // ShowError, and the dialog stays open either way, so the user can retry.
                ShowError = false;
                IsUpdating = true;
                bool result = await _updateService.Update();
                IsUpdating = false;

                if (!result)
                    ShowError = true;
            }
        }

        public async void SkipThisVersionCommand()
        {
            // The skip is recorded before the dialog closes.
            _updateService.SkipVersion();
            await CloseCommand();
        }
    }
}
