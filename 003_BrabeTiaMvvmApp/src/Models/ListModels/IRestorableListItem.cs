using System;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public interface IRestorableListItem
    {
        /// <summary>
        /// The Boolean argument is true when the value was a number out of range and false when it
        /// was no valid value; the list item models pick their alert text by it.
        /// </summary>
        Action<Boolean> ValueRestored { get; set; }
    }
}
