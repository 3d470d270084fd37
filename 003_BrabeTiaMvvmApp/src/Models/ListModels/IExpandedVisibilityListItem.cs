/*
 * Gives list items one settable IsVisibleExpanded flag for views to bind.
 */
namespace BrabeTia.MvvmApp.Models.ListModels
{
    public interface IExpandedVisibilityListItem
    {
        bool IsVisibleExpanded { get; set; }
    }
}
