using BrabeTia.MvvmApp.ViewModels;
using MvvmCross.Platforms.Wpf.Views;
using MvvmCross.ViewModels;
using VALNOTEC.Config.Two.Core.Attributes;

namespace VALNOTEC.Config.Two.Desktop.Views.DialogViews
{
    /// <summary>
    /// View of a dialog view model. The presenter shows it as a dialog: in the window of the view
    /// model that hosts it (its view model's HostingModel), else over the main view.
    /// </summary>
    [Dialog]
    public class HostableDialogView : MvxWpfView, IHostableDialog
    {
        public MvxViewModel HostingModel
        {
            get => (DataContext as IDialogWindow)?.HostingModel;
            set => ((IDialogWindow)DataContext).HostingModel = value;
        }
    }
}
