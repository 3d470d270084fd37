/*
 * Shows grouped search results and returns the element the user picks. Results either arrive ready
 * in the SearchInputModel passed to Prepare, or are rebuilt on each FilterText change by
 * publishing a SearchMessage with an empty list for subscribers to fill. In both paths, empty
 * groups are dropped and each element gets the search pattern. Picking an element either opens its
 * dialog and hands the element over through SearchAssistant, or closes this view with the element
 * as its result.
 */
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using MvvmCross;
using MvvmCross.Commands;
using MvvmCross.Navigation;
using MvvmCross.Plugin.Messenger;

namespace BrabeTia.MvvmApp.ViewModels
{
   public class SearchViewModel : BaseViewModel<SearchInputModel, SearchedElement>
    {
        #region Private fields

        private string _filterText;
        private ICollection<SearchedElementsGroup> _searchedElementsGroups;
        private readonly IMvxNavigationService _navigationService;

        #endregion

        #region Properties

        public string FilterText
        {
            get => _filterText;
            set
            {
                SetProperty(ref _filterText, value);
                // This runs on every set, even when the value is unchanged, so assigning the same
                // text repeats the search.
                ChangeFilteringText(value);
            }
        }

        public ICollection<SearchedElementsGroup> SearchedElementsGroups
        {
            get => _searchedElementsGroups;
            set => SetProperty(ref _searchedElementsGroups, value);
        }

        #endregion

        #region Commands

        public SearchViewModel(IMvxNavigationService navigationService)
        {
            _navigationService = navigationService;
        }

        public async void NavigateToSelectedItemCommand(SearchedElement searchedElement)
        {
            if (searchedElement == null)
            {
                return;
            }

            if (searchedElement.ViewModel is BaseDialogViewModel)
            {
                // SearchedElement is set and SearchAction raised only after the navigation call
                // completes. This view is not closed on this path.
                await _navigationService.Navigate(searchedElement.ViewModel);
                SearchAssistant.SearchedElement = searchedElement;
                SearchAssistant.Search();
            }
            else
            {
                if (searchedElement.ViewModel is IRestoreFocusViewSkipper viewModel)
                {
                    viewModel.CalledFromSearchView = true;
                }

                // The element becomes this view's navigation result, so opening its target is left
                // to the code that navigated here.
                await _navigationService.Close(this, searchedElement);
            }
        }

        #endregion

        #region Public methods

        public override void Prepare(SearchInputModel inputModel)
        {
            if (inputModel == null)
            {
                return;
            }
            
            // ToList copies only the group collection; the elements inside are the same objects,
            // so setting SearchPattern also changes them in the input model.
            SearchedElementsGroups = inputModel.SearchedElementsGroups.Where(e => e.SearchedElements.Count > 0).ToList();
            foreach (var group in SearchedElementsGroups)
            {
                foreach (var searchedElement in group.SearchedElements)
                {
                    searchedElement.SearchPattern = inputModel.Pattern;
                }
            }
        }

        public void ClearFilterTextCommand()
        {
            FilterText = string.Empty;
        }

        public void ChangeFilteringText(string filteringText)
        {
            if (string.IsNullOrEmpty(filteringText))
            {
                // Empty text sets the results to null, not to an empty list.
                SearchedElementsGroups = null;
                return;
            }
            var list = new List<SearchedElementsGroup>();
            // The list is read right after Publish returns, so only groups added by subscribers
            // during Publish are shown.
            Mvx.IoCProvider.Resolve<IMvxMessenger>().Publish(new SearchMessage(this, list, filteringText));

            SearchedElementsGroups = list.Where(e => e.SearchedElements.Count > 0).ToList();
            foreach (var group in SearchedElementsGroups)
            {
                foreach (var searchedElement in group.SearchedElements)
                {
                    searchedElement.SearchPattern = filteringText;
                }
            }
        }

        #endregion
    }
}
