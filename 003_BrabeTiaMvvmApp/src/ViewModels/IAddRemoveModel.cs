/*
 * Add and remove flags, a saved index and a multi-list flag, plus a call that changes the selected
 * view model.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    public interface IAddRemoveModel
    {
        bool AddedItem { get; set; }
        bool RemovedItem { get; set; }
        int SavedIndex { get; set; }
        bool IsMultiList { get; set; }

        void ChangeSelectedItem(BaseViewModel viewModel);
    }
}
