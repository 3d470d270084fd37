/*
 * Contravariant in T, so an implementation for object also serves any reference element type.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    public interface IInitializableViewModel<in T>
    {
        void Initialize(T element);
    }
}
