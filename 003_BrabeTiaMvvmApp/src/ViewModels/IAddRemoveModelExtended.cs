/*
 * Exposes a single read-only integer, AddedEventSpecialIndex.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    public interface IAddRemoveModelExtended
    {
        int AddedEventSpecialIndex { get; }
    }
}
