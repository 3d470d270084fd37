/*
 * Opens a saved configuration file on the desktop. RenavigateAction shows an open-file dialog
 * filtered to memory image formats and passes the chosen path to LoadConfiguration.
 * LoadConfiguration reads the file as bytes, decides whether it is an EMI image from the path
 * suffix, and asks the configuration service to load it. The window title is updated only when
 * loading succeeds. LoadEmiConfiguration takes the same route for bytes that are already in
 * memory.
 */
using System;
using System.Threading.Tasks;
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.ConfigurationViewModels;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Desktop.ViewModels
{
    public class OpenConfigurationDesktopViewModel : BaseViewModel, IOpenConfigurationViewModel, IContextChecker
    {
        private readonly IConfigurationService _configurationService;
        private readonly IWindowsDialogService _windowsDialogService;
        private readonly IFileService _fileService;
        private readonly IDataContext _context;

        public override string Title => Resource.OpenDots;
        public override bool Renavigate => true;

        public OpenConfigurationDesktopViewModel(IConfigurationService configurationService,
            IWindowsDialogService windowsDialogService, IFileService fileService,
            IDataContext context) 
        {
            _configurationService = configurationService;
            _windowsDialogService = windowsDialogService;
            _fileService = fileService;
            _context = context;
        }

        /// <summary>
        /// Returns false when the dialog is cancelled; otherwise it returns the boolean load
        /// result, boxed as an object.
        /// </summary>
        public override async Task<object> RenavigateAction()
        {
            var filter = new[]
            {
                Resource.FileFilterMemoryImages,
                Resource.FileFilterEMI,
                Resource.FileFilterCMI
            };
            var file = _windowsDialogService.GetPathToFileOpen(filter, "emi");
            if (file == null) return false;
            return await LoadConfiguration(file, null);
        }

        /// <summary>
        /// The code and displayLoadMessage arguments are passed to the service unchanged. Any
        /// exception, whether from reading the file or from the service, is logged and reported
        /// through a dialog message, and the method returns false instead of throwing.
        /// </summary>
        public async Task<bool> LoadConfiguration(string pathToConfigurationFile, string code, bool displayLoadMessage = true)
        {
            var result = false;
            try
            {
                var configuration = _fileService.LoadBinaryFile(pathToConfigurationFile);
                var isEmiFile = IsEmiFile(pathToConfigurationFile);
                result = await _configurationService.LoadConfiguration(configuration, isEmiFile, code, displayLoadMessage);

                if (result)
                {
                    _configurationService.UpdateTitle(pathToConfigurationFile, _context.CurrentContext.Type);
                }
            }
            catch (Exception e)
            {
                _logger.Error($"Cannot open file {e}");
                _messenger.Publish(new ShowDialogInMainViewMessage(this, Resource.Configuration, Resource.CanNotLoadFile));
            }
            return result;
        }

        /// <summary>
        /// Always treats the bytes as EMI. There is no try/catch here, so service exceptions reach
        /// the caller, unlike LoadConfiguration. The path is used only for the title.
        /// </summary>
        public async Task<bool> LoadEmiConfiguration(byte[] emiFile, string pathToConfigurationFile, string code, bool displayLoadMessage = true)
        {
            var result = await _configurationService.LoadConfiguration(emiFile, true, code, displayLoadMessage);
            if (result)
            {
                _configurationService.UpdateTitle(pathToConfigurationFile, _context.CurrentContext.Type);
            }
            return result;
        }

        private bool IsEmiFile(string fileName)
        {
            // A case-sensitive suffix test: "a.emi" is true, while "a.cmi" and "a.EMI" are false.
            return fileName.EndsWith("emi");
        }
    }
}
