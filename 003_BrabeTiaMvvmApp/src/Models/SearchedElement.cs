/*
 * One search hit: its message, the search pattern, the found item, and the view model and sub view
 * model it is tied to.
 */
using BrabeTia.MvvmApp.ViewModels;

namespace BrabeTia.MvvmApp.Models
{
    public class SearchedElement
    {
        public string Message { get; set; }

        public string SearchPattern { get; set; }

        public object Item { get; set; }

        public BaseViewModel ViewModel { get; set; }

        public BaseViewModel SubViewModel { get; set; }
    }
}
