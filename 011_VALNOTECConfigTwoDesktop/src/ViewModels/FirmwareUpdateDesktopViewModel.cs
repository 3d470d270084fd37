/*
 * Drives the desktop firmware update window: the user picks an .efi2 or .efiz file, and
 * UpdateCommand loads it and passes it to the base Update routine. An .efi2 file is sent as raw
 * bytes, while an .efiz file is loaded as a FirmwarePack. CanUpdate gates the update button and is
 * recalculated whenever the path changes and after each attempt. A Retry hook from the base class
 * reruns the whole update.
 */
using System.IO;
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Models;
using GaltaLio.Models.RequestsAndResponses.Responses;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;

namespace VALNOTEC.Config.Two.Desktop.ViewModels
{
    public class FirmwareUpdateDesktopViewModel : FirmwareUpdateBaseViewModel
    {
        private readonly IWindowsDialogService _windowsDialogService;
        private readonly IFileService _fileService;

        #region PublicVariables

        private string _filePath;
        public string FilePath
        {
            get => _filePath;
            set
            {
                SetProperty(ref _filePath, value);
                // Every path change re-evaluates whether the update button is enabled.
                RefreshCanUpdate();
            }
        }

        private bool _canUpdate;
        public bool CanUpdate
        {
            get => _canUpdate;
            set => SetProperty(ref _canUpdate, value);
        }

        private string _windowTitle;
        public string WindowTitle
        {
            get => _windowTitle;
            set => SetProperty(ref _windowTitle, value);
        }

        #endregion PublicVariables

        public FirmwareUpdateDesktopViewModel(IWindowsDialogService windowsDialogService, ISerialPortChecker serialPortChecker, IFirmwareService firmwareService,
            IFileService fileService, IAppConfigurationService appConfigurationService) 
            : base(appConfigurationService, firmwareService, serialPortChecker)
        {
            _windowsDialogService = windowsDialogService;
            _fileService = fileService;
            WindowTitle = $"{Resource.FirmwareUpdate} - {Constants.AppName}";

            // Retry reruns the full command, including the busy check, the file check and
            // reloading the file.
            Retry += () => UpdateCommand();
        }

        public void GetPathToFileCommand()
        {
            // Cancelling the dialog keeps the previous path, because FilePath is only assigned
            // when a path comes back.
            var path = _windowsDialogService.GetPathToFileOpen(new[] { Resource.FileFilterFirmware, Resource.FileFilterEFI2, Resource.FileFilterEFIZ }, "efi2;efiz");
            if (path != null)
                FilePath = path;
        }

        public async void UpdateCommand()
        {
            // Disabled first so that a second click can't start a parallel update while the
            // dialogs below are awaited.
            CanUpdate = false;
            // WindowHelper.FirmwareUpdating is a shared static flag, so an update running from any
            // window blocks this one.
            if (WindowHelper.FirmwareUpdating)
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, this, Resource.OperationInProgress, Resource.FirmwareUpdate);
                RefreshCanUpdate();
                return;
            }
            if (!File.Exists(FilePath))
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, this, Resource.WrongFilePath, Resource.FirmwareUpdate, false);
                RefreshCanUpdate();
                return;
            }
            try
            {
                var extension = _fileService.GetExtensionFromPath(FilePath);
                byte[] content = null;
                FirmwarePack pack = null;
                // Exactly one of content or pack is non-null when Update is called. Any other
                // extension throws, and the catch below reports it as a file that can't be loaded.
                switch (extension)
                {
                    case FileExtension.Efi2:
                        content = _fileService.LoadBinaryFile(FilePath);
                        pack = null;
                        break;
                    case FileExtension.Efiz:
                        content = null;
                        pack = LoadFirmwarePack(FilePath);
                        break;
                    default:
                        throw new FileFormatException();
                }
                UpdateSteps();
                await Update(content, pack, null, null);
                RefreshCanUpdate();
           }
            catch
            {
                await DialogAssistant.ShowInfoDialog(_navigationService, this, Resource.CanNotLoadFile, Resource.FirmwareUpdate, false);
           }
        }

        private void RefreshCanUpdate()
        {
            // The button is enabled after a caught error, so that a retry is possible, or when a
            // path is set and no update is running. For example, with no error, path "fw.efi2" and
            // InProgress true, the result is false.
            CanUpdate = ErrorCaught || (_filePath != string.Empty && !InProgress);
        }
    }
}
