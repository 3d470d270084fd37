/*
 * Exposes the selected tab as a settable BaseViewModel.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    public interface ITabViewModel
    {
        BaseViewModel SelectedTab { get; set; }
    }
}
