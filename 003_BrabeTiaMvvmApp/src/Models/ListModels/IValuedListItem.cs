/*
 * Holds a Value of type T next to an ObservableValue of the same type.
 */
namespace BrabeTia.MvvmApp.Models.ListModels
{
    public interface IValuedListItem<T>
    {
        T Value { get; set; }

        T ObservableValue { get; set; }
    }
}
