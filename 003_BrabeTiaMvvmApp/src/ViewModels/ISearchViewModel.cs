/*
 * Takes a sending view model, a SearchMessage and a SearchedElementsGroup to run a search.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;

namespace BrabeTia.MvvmApp.ViewModels
{
    public interface ISearchViewModel
    {
        void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup);
    }
}
