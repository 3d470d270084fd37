/*
 * Exposes a settable SelectedItem of type BaseViewModel.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    public interface IListSelectedItemViewDisplayer
    {
        BaseViewModel SelectedItem { get; set; }
    }
}
