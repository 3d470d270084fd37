/*
 * Restores the smart home tab selection each time the view appears.
 */
using BrabeTia.Desktop.Extensions;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.Utils;
using GaltaLio.DataContext;

namespace VALNOTEC.Config.Two.Desktop.ViewModels.LeftMenuViewModels.CpxViewModels.HardwareViewModels.SmartHomeViewModels
{
    public class SmartHomeDesktopViewModel : SmartHomeViewModel
    {
        public SmartHomeDesktopViewModel(IDataContext context) : base(context)
        {
        }

        public override void ViewAppearing()
        {
            base.ViewAppearing();

            // Reselects whichever tab was checked; when neither is, Devices is chosen and
            // SelectedTab is also set to the devices view model.
            if (IsDevicesChecked)
            {
                SelectDevicesCommand();
            }
            else if (IsRulesChecked)
            {
                SelectRulesCommand();
            }
            else
            {
                SelectDevicesCommand();
                SelectedTab = SmartHomeDevicesViewModel;
            }
        }
    }
}
