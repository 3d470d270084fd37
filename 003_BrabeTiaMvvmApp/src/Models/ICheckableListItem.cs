/*
 * Gives list items a checked state plus read-only and inactive flags, all settable.
 */
namespace BrabeTia.MvvmApp.Models
{
    public interface ICheckableListItem
    {
        bool CheckedObservable { get; set; }

        bool IsReadOnly { get; set; }

        bool IsInactive { get; set; }
    }
}
