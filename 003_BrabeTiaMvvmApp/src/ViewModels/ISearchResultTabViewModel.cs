/*
 * Pairs a settable MainModel with a read-only TabModel, both BaseViewModel.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    public interface ISearchResultTabViewModel
    {
        BaseViewModel MainModel { get; set; }
        BaseViewModel TabModel { get; }
    }
}
