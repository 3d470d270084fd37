// Stand-in for MvvmCross.ViewModels view models: IMvxViewModel and its generic forms, MvxViewModel,
// MvxViewModel<TResult> and MvxViewModel<TParameter, TResult> with their life cycle.
using System.Threading.Tasks;

namespace MvvmCross.ViewModels
{
    public interface IMvxViewModel
    {
        void Prepare();
        Task Initialize();
        void ViewAppearing();
        void ViewAppeared();
        void ViewDisappeared();
        void ViewDestroy(bool viewFinishing = true);
    }

    public interface IMvxViewModel<TParameter> : IMvxViewModel
    {
        void Prepare(TParameter parameter);
    }

    /// <summary>A view model whose navigation waits for the result it is closed with.</summary>
    public interface IMvxViewModelResult<TResult> : IMvxViewModel
    {
        TaskCompletionSource<TResult> CloseCompletionSource { get; set; }
    }

    public interface IMvxViewModel<TParameter, TResult> : IMvxViewModel<TParameter>, IMvxViewModelResult<TResult>
    {
    }

    /// <summary>
    /// Life cycle: navigation calls Prepare (with the parameter, if any), then Initialize, then shows it;
    /// the presenter reports ViewAppearing, ViewAppeared, ViewDisappeared and ViewDestroy.
    /// </summary>
    public abstract class MvxViewModel : MvxNotifyPropertyChanged, IMvxViewModel
    {
        public virtual void Prepare() { }
        public virtual Task Initialize() => Task.CompletedTask;
        public virtual void ViewAppearing() { }
        public virtual void ViewAppeared() { }
        public virtual void ViewDisappeared() { }
        public virtual void ViewDestroy(bool viewFinishing = true) { }

        /// <summary>Ends a pending result navigation with the default result (closed without a result).</summary>
        internal virtual void CompleteWithoutResult() { }
    }

    public abstract class MvxViewModel<TResult> : MvxViewModel, IMvxViewModelResult<TResult>
    {
        public TaskCompletionSource<TResult> CloseCompletionSource { get; set; }

        /// <summary>A finishing view ends a pending result navigation with the default result.</summary>
        public override void ViewDestroy(bool viewFinishing = true)
        {
            if (viewFinishing)
                CompleteWithoutResult();
            base.ViewDestroy(viewFinishing);
        }

        internal override void CompleteWithoutResult() => CloseCompletionSource?.TrySetResult(default);
    }

    public abstract class MvxViewModel<TParameter, TResult> : MvxViewModel<TResult>, IMvxViewModel<TParameter, TResult>
    {
        public abstract void Prepare(TParameter parameter);
    }
}
