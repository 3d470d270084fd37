using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;

namespace BrabeTia.MvvmApp.Extensions
{
    /// <summary>
    /// The search helpers of SearchAssistant called on the view model that hosts the results.
    /// </summary>
    public static class SearchExtensions
    {
        public static void AddGroup(this BaseViewModel sender, GroupListItemModel group, SearchedElementsGroup searchElementsGroups, string searchText, string prefix = null, BaseViewModel subViewModel = null)
        {
            SearchAssistant.AddGroup(sender, group, searchElementsGroups, searchText, prefix, subViewModel);
        }

        public static void AddSearchElement(this BaseViewModel sender, string groupText, string elementText, SearchedElementsGroup searchElementsGroups, string searchText, string prefix = null, BaseViewModel subViewModel = null, object subListItem = null)
        {
            SearchAssistant.AddSearchElement(sender, groupText, elementText, searchElementsGroups, searchText, prefix, subViewModel, subListItem);
        }
    }
}
