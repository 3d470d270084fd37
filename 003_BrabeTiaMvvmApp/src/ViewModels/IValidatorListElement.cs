/*
 * Gives an element a ListView sequence of view models, a ListViewIndex and a ParentView, all
 * settable.
 */
using System.Collections.Generic;

namespace BrabeTia.MvvmApp.ViewModels
{
    public interface IValidatorListElement
    {
        IEnumerable<BaseViewModel> ListView { get; set; }

        int ListViewIndex { get; set; }

        BaseViewModel ParentView { get; set; }
    }
}
