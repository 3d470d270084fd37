/*
 * Collects search matches from view models into result groups and passes a picked result on to
 * listeners. Callers use AddGroup or AddSearchElement as extension methods on the view model being
 * searched. Each builds an arrow-joined path and adds a SearchedElement when the path contains the
 * search text. SearchViewModel later sets SearchedElement and calls Search to raise SearchAction.
 */
using System;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;

namespace BrabeTia.MvvmApp.Utils
{
    public static class SearchAssistant
    {
        #region Events

        public static event Action SearchAction;

        #endregion

        #region Properties

        public static SearchedElement SearchedElement { get;  set; }

        #endregion

        #region Public methods

        public static void Search()
        {
            // With no subscribers, the null-conditional call does nothing.
            SearchAction?.Invoke();
        }

        #endregion

        #region Static methods

        public static void AddGroup(this BaseViewModel sender, GroupListItemModel group, SearchedElementsGroup searchElementsGroups, string searchText, string prefix = null, BaseViewModel subViewModel = null)
        {
            // A hidden group is skipped together with all its items and their children.
            if (!group.IsVisible)
            {
                return;
            }

            foreach (var item in group.Items)
            {
                // The path is the group text, then the item text, optionally preceded by prefix:
                // prefix "A", group "B" and item "C" give "A -> B -> C". Matching lowercases both
                // sides, so it ignores case.
                var toSearch = string.Join(" -> ", group.Text, item.ToSearchingString());
                var message = string.IsNullOrEmpty(prefix) ? toSearch : string.Join(" -> ", prefix, toSearch);

                if (item.IsVisible)
                {
                    if (message.ToLower().Contains(searchText.ToLower()))
                    {
                        searchElementsGroups.SearchedElements.Add(new SearchedElement() { Item =  item, Message = message, ViewModel = sender, SubViewModel = subViewModel});
                    }
                    if (item.Items != null && item.Items.Count > 0)
                    {
                        // Children are searched under a new group with the same group text, so a
                        // child's path leaves out its parent item's text. Children of hidden items
                        // are never visited.
                        var newGroup = new GroupListItemModel() {Text = group.Text, Items = item.Items};
                        AddGroup(sender, newGroup, searchElementsGroups, searchText, prefix, subViewModel);
                    }
                }
            }
        }
        public static void AddSearchElement(this BaseViewModel sender, string groupText, string elementText, SearchedElementsGroup searchElementsGroups, string searchText, string prefix = null, BaseViewModel subViewModel = null, object subListItem = null)
        {
            var toSearch = string.Join(" -> ", groupText, elementText);
            var message = string.IsNullOrEmpty(prefix) ? toSearch : string.Join(" -> ", prefix, toSearch);

            if (message.ToLower().Contains(searchText.ToLower()))
            {
                // Item holds subListItem, which stays null when no list entry is passed.
                searchElementsGroups.SearchedElements.Add(new SearchedElement() { Item =  subListItem, Message = message, ViewModel = sender, SubViewModel = subViewModel});
            }
        }

        #endregion
    }
}
