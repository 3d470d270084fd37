/*
 * Lets callers ask an implementer to select a given list item, passed as object.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    public interface IListItemSelector
    {
        void SelectListItem(object item);
    }
}
