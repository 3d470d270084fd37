/*
 * Messenger payload holding a search text and the groups of elements found for it.
 */
using BrabeTia.MvvmApp.Models;
using MvvmCross.Plugin.Messenger;
using System.Collections.Generic;

namespace BrabeTia.MvvmApp.Messages
{
    public class SearchMessage : MvxMessage
    {
        #region-- public --

        #region -- public field --

        /// <summary>
        /// A public field, so unlike the get-only collection it can be reassigned after the message
        /// is created.
        /// </summary>
        public string SearchText;
        #endregion public field

        #region-- public properties --

        public ICollection<SearchedElementsGroup> SearchElementsGroups { get; }

        #endregion public properties

        #region-- construction --

        public SearchMessage(object sender,
            ICollection<SearchedElementsGroup> searchElementsGroups,
            string searchText) : base(sender)
        {
            SearchElementsGroups = searchElementsGroups;
            SearchText = searchText;
        }

        #endregion construction

        #endregion public
    }
}
