/*
 * Saves the current device configuration to an .emi or .cmi file chosen in a save dialog.
 * RenavigateAction snapshots the file context and then runs SaveConfiguration, which validates the
 * fields, asks for a path, clones the current device into FileContext, and writes the bytes
 * produced by the configuration service. If anything throws, the snapshot is restored into
 * FileContext and a failure snack bar is shown. The onlySave flag suppresses the success
 * notifications and the title update.
 */
using System;
using System.Threading.Tasks;
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Factories;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.ConfigurationViewModels;

namespace VALNOTEC.Config.Two.Desktop.ViewModels
{
    public class SaveConfigurationDesktopViewModel : BaseDialogViewModel, ISaveConfigurationViewModel, IContextChecker
    {
        private readonly IConfigurationService _configurationService;
        private readonly IWindowsDialogService _windowsDialogService;
        private readonly IFileService _fileService;
        private readonly IDataContext _context;
        private readonly IDeviceService _deviceService;

        public override string Title => Resource.SaveAsDots;
        public override bool Renavigate => true;

        public SaveConfigurationDesktopViewModel(IConfigurationService configurationService, IWindowsDialogService windowsDialogService, 
            IFileService fileService, IDeviceService deviceService, IDataContext context)
        {
            _configurationService = configurationService;
            _windowsDialogService = windowsDialogService;
            _fileService = fileService;
            _deviceService = deviceService;
            _context = context;
        }

        public override async Task<object> RenavigateAction()
        {
            // Without an argument it performs a full save, with notifications and a title update.
            return await RenavigateAction(false);
        }

        public override async Task<object> RenavigateAction(object obj)
        {
            // Only a boxed true selects the quiet save; null or any non-bool value means a full
            // save.
            var isOnlySave = obj is bool onlySave && onlySave;
            // Snapshot taken before saving, from FileContext or, if that is null, from
            // CurrentContext. The catch puts it back, because SaveConfiguration replaces
            // FileContext before writing the file.
            var currentDevice = _deviceService.GetDeviceClone(_context.FileContext ?? _context.CurrentContext);
            try
            {
                return SaveConfiguration(isOnlySave);
            }
            catch (Exception e)
            {
                _logger.Error($"Can not save configuration {e}");
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.SavingConfigurationFailed)));
                _context.FileContext = currentDevice;
                return false;
            }
        }

        private bool SaveConfiguration(bool onlySave)
        {
            // Invalid fields stop the save before any dialog is shown; WrongConfigurationMessage
            // is published and false is returned.
            if (!ValidatorAssistant.ValidateFields(this, _messenger, _navigationService))
            {
                _messenger.Publish(new WrongConfigurationMessage(this));
                return false;
            }

            var filter = new[]
            {
                Resource.FileFilterEMI,
                Resource.FileFilterCMI
            };
            var file = _windowsDialogService.GetPathToFileSave(filter, "emi");
            if (file == null) return false;

            // FileContext becomes a clone of the current device, not the live object, so later
            // edits don't change what is recorded as saved.
            var device = _deviceService.GetDeviceClone(_context.CurrentContext);
            _context.FileContext = device;

            // The format follows the chosen file name, so a path ending in "emi" produces EMI
            // content and other paths produce the other format.
            var content = _configurationService.GetFileContent(IsEmiFile(file));
            _fileService.SaveBinaryFile(file, content);

            if (!onlySave)
            {
                _messenger.Publish(new SnackBarMessage(this,
                SnackBarMessageFactory.CorrectMessage(Resource.ConfigurationSavedSuccefully)));
                _messenger.Publish(new ConfigurationWrittenMessage(this));
                _configurationService.UpdateTitle(file, _context.CurrentContext.Type);
            }

            return true;
        }

        private bool IsEmiFile(string fileName)
        {
            // The same case-sensitive suffix rule as in the open dialog: "x.emi" is true, while
            // "x.cmi" and "x.EMI" are false.
            return fileName.EndsWith("emi");
        }
    }
}
