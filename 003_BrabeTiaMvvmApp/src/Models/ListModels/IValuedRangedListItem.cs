/*
 * Adds a lower value, with its own observable counterpart, to a valued item.
 */
namespace BrabeTia.MvvmApp.Models.ListModels
{
    public interface IValuedRangedListItem<T> : IValuedListItem<T>
    {
        T LowerValue { get; set; }
        T ObservableLowerValue { get; set; }
    }
}
