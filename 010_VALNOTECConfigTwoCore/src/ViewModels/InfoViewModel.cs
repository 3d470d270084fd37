/*
 * Backs the application's info dialog: it shows the installed version, looks for a newer version
 * in the background, and offers issue reporting and a self-update.
 */
using GaltaLio.Factories;
using GaltaLio.Services;
using GaltaLio.Utils;
using MvvmCross;
using System;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.Utils;
using Constants = VALNOTEC.Config.Two.Core.Utils.Constants;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class InfoViewModel : BaseDialogViewModel
    {
        private readonly IUpdateService _updateService;
        private readonly IApplicationService _applicationService;
        private string _version;
        private string _availableVersion;
        private bool _isUpdating;
        private bool _showError;
        public string Version
        {
            get => _version;
            set => SetProperty(ref _version, value);
        }

        public string AvailableVersion
        {
            get => _availableVersion;
            set => SetProperty(ref _availableVersion, value);
        }

        public bool IsUpdating
        {
            get => _isUpdating;
            set => SetProperty(ref _isUpdating, value);
        }

        public bool ShowError
        {
            get => _showError;
            set => SetProperty(ref _showError, value);
        }

        public override string Title => $"{Constants.AppName} - {Resource.Info}";

        /// <summary>
        /// Replaces the {0} placeholder with the current year each time it is read.
        /// </summary>
        public string CopyrightText => Resource.CopyrightTemplate.Replace("{0}", DateTime.Now.Year.ToString());

        public InfoViewModel(IApplicationService applicationService, IUpdateService updateService)
        {
            _updateService = updateService;
            _applicationService = applicationService;
            // The check runs once per construction, one second after it, off the UI thread. Only
            // the version text is set back on the GUI thread, and only when a newer version
            // exists.
            Task.Run(
                () =>
                {
                    Thread.Sleep(1000);
                    if (_updateService.IsNewerVersionAvailable(false))
                    {
                        WindowHelper.ExecuteOnGuiThread(() => { AvailableVersion = _updateService.GetAvaliableVersion(); });
                    }
                }
            );
        }

        public override void ViewAppearing()
        {
            Version = _applicationService.GetVerion();
        }

        public async void ReportIssueCommand()
        {
            ReportIssueViewModel viewModel = Mvx.IoCProvider.Resolve<IReportIssueViewModel>() as ReportIssueViewModel;
            var result = await _navigationService.Navigate(viewModel);
            // A critical report error suppresses both the snackbar and the close.
            if (!viewModel.IsCriticalReportError)
            {
                // A true result means sent and a false result means failed. A null result shows
                // nothing and keeps the info dialog open.
                if (result == true)
                {
                    _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.CorrectMessage(Resource.EmailHasBeenSent)));
                }
                else if (result == false)
                {
                    _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.CanNotSendEmail)));
                }

                if (result != null)
                {
                    await CloseCommand();
                }
            }
        }

        public async void UpdateCommand()
        {
            // The IsUpdating flag ignores repeat clicks while an update is running, and ShowError
            // is cleared before each attempt and set when it fails.
            if (!IsUpdating)
            {
                ShowError = false;
                IsUpdating = true;
                var success = await _updateService.Update();
                IsUpdating = false;
                if (!success)
                {
                    ShowError = true;
                }
            }
        }
    }
}
