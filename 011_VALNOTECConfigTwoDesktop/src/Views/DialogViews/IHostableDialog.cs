/*
 * Lets a dialog view carry the MvvmCross view model that hosts it.
 */
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Desktop.Views.DialogViews {
    public interface IHostableDialog {
        MvxViewModel HostingModel { get; set; }
    }
}
