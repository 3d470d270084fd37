/*
 * A headed group of search hits. The constructor starts it with an empty list, so SearchedElements
 * is non-null until it is reassigned.
 */
using System.Collections.Generic;

namespace BrabeTia.MvvmApp.Models
{
    public class SearchedElementsGroup
    {
        public SearchedElementsGroup()
        {
            SearchedElements = new List<SearchedElement>();
        }

        public string Header { get; set; }
        public ICollection<SearchedElement> SearchedElements { get; set; }
    }
}
