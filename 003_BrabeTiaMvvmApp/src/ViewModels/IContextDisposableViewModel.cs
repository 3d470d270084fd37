/*
 * Gives view models a parameterless ContextDispose method for callers to invoke.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    public interface IContextDisposableViewModel
    {
        void ContextDispose();
    }
}
