/*
 * Information dialog whose message and error, alert and OK flags are set by the opener for the
 * view to bind to. Its one command replaces the dialog with the connection settings view.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    using BrabeTia.MvvmApp.Messages;
    using BrabeTia.MvvmApp.Utils;
    using MvvmCross;

    public class InfoDialogViewModel : BaseDialogViewModel
    {
        private string _infoMessage;
        public string InfoMessage
        {
            get { return _infoMessage; }
            set { SetProperty(ref _infoMessage, value); }
        }

        private bool _isError;
        public bool IsError
        {
            get { return _isError; }
            set { SetProperty(ref _isError, value); }
        }

        private bool _isAlert;
        public bool IsAlert
        {
            get { return _isAlert; }
            set { SetProperty(ref _isAlert, value); }
        }

        private bool _isOk;
        public bool IsOk
        {
            get { return _isOk; }
            set { SetProperty(ref _isOk, value); }
        }

        private bool _displayConnectionButton;

        public bool DisplayConnectionButton
        {
            get { return _displayConnectionButton; }
            set { SetProperty(ref _displayConnectionButton, value); }
        }


        public async void ShowConnectionSettingsCommand()
        {
            // This dialog closes first, then DoEventsMessage is published, and only then is the
            // settings view navigated to.
            await base.CloseCommand();
            _messenger.Publish(new DoEventsMessage(this));
            // The cast requires the registered IConnectionSettingsViewModel implementation to
            // derive from BaseDialogViewModel; otherwise it throws InvalidCastException.
            var connectionSettings = (BaseDialogViewModel)Mvx.IoCProvider.Resolve<IConnectionSettingsViewModel>();
            await _navigationService.Navigate(connectionSettings);
        }
    }
}
