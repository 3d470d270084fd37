/*
 * Desktop variant of the migration view model that adds a file dialog for picking the EMI file to
 * import; everything else comes from the base view model.
 */
using BrabeTia.Desktop.Services;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using VALNOTEC.Config.Two.Core.ViewModels;
using GaltaLio.ResourceData;
using GaltaLio.Resources;
using GaltaLio.Services;

namespace VALNOTEC.Config.Two.Desktop.ViewModels.ConfigurationViewModels.NewConfigurationViewModels.ImportViews
{
    public class MigrationDesktopViewModel : MigrationBaseViewModel
    {
        private readonly IWindowsDialogService _windowsDialogService;

        public MigrationDesktopViewModel(IDeviceService deviceService, IFileService fileService, IEmiService emiService, IMemoryMapService memoryMapService,
            IWindowsDialogService windowsDialogService,IConfigurationService configurationService)
            : base (fileService, emiService, memoryMapService, deviceService, configurationService)
        {
            _windowsDialogService = windowsDialogService;
        }

        public void GetPathToFileCommand()
        {
            // The filter offers EMI files with "emi" as the default extension; a cancelled dialog
            // returns null and leaves FilePath unchanged.
            string path = _windowsDialogService.GetPathToFileOpen(new[] { Resource.FileFilterEMI }, "emi", string.Empty);
            if (path != null)
            {
                FilePath = path;
            }
        }
    }
}
