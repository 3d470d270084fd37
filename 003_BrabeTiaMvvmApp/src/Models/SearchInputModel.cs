/*
 * Pairs a search pattern with a collection of searched-element groups.
 */
using System.Collections.Generic;

namespace BrabeTia.MvvmApp.Models
{
    public class SearchInputModel
    {
        public ICollection<SearchedElementsGroup> SearchedElementsGroups { get; set; }

        public string Pattern { get; set; }
    }
}
