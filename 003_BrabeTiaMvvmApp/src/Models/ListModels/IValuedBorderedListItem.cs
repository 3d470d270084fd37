/*
 * Extends a valued list item with settable Max and Min values of type T.
 */
namespace BrabeTia.MvvmApp.Models.ListModels
{
    public interface IValuedBorderedListItem<T> : IValuedListItem<T>
    {
        T Max { get; set; }

        T Min { get; set; }
    }
}
