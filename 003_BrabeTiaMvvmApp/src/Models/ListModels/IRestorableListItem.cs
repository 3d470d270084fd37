using System;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public interface IRestorableListItem
    {
        /// <summary>
        /// The Boolean argument is given no meaning by this code.
        /// </summary>
        Action<Boolean> ValueRestored { get; set; }
    }
}
