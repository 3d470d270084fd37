// Stand-in for MvvmCross.Navigation: IMvxNavigationService, MvxNavigationService, IMvxNavigationCache, IMvxBundle.
using System.Threading;
using System.Threading.Tasks;
using MvvmCross.Presenters;
using MvvmCross.ViewModels;

namespace MvvmCross.Navigation
{
    public interface IMvxBundle
    {
    }

    public interface IMvxNavigationCache
    {
    }

    public class MvxNavigationCache : IMvxNavigationCache
    {
    }

    /// <summary>
    /// Navigation runs Prepare (with the parameter, if any), starts Initialize, shows the view model through the
    /// registered IMvxViewPresenter (none registered: shown as far as navigation goes), then waits for Initialize.
    /// A result navigation then waits until the view model is closed; closing without a result, or the token
    /// being cancelled, closes it with the default result.
    /// </summary>
    public interface IMvxNavigationService
    {
        /// <summary>True when the presenter showed the view model.</summary>
        Task<bool> Navigate(IMvxViewModel viewModel, IMvxBundle presentationBundle = null, CancellationToken token = default);
        Task<bool> Navigate<TViewModel>(IMvxBundle presentationBundle = null, CancellationToken token = default) where TViewModel : IMvxViewModel;
        Task<TResult> Navigate<TResult>(IMvxViewModelResult<TResult> viewModel, IMvxBundle presentationBundle = null, CancellationToken token = default);
        Task<TResult> Navigate<TParameter, TResult>(IMvxViewModel<TParameter, TResult> viewModel, TParameter param, IMvxBundle presentationBundle = null, CancellationToken token = default);
        Task<bool> Close(IMvxViewModel viewModel, CancellationToken cancellationToken = default);
        Task<bool> Close<TResult>(IMvxViewModelResult<TResult> viewModel, TResult result, CancellationToken cancellationToken = default);
    }

    public class MvxNavigationService : IMvxNavigationService
    {
        public MvxNavigationService(IMvxNavigationCache navigationCache, IMvxViewModelLoader viewModelLoader)
        {
            NavigationCache = navigationCache;
            ViewModelLoader = viewModelLoader;
        }

        protected IMvxNavigationCache NavigationCache { get; }

        protected IMvxViewModelLoader ViewModelLoader { get; }

        private static IMvxViewPresenter Presenter =>
            Mvx.IoCProvider.CanResolve<IMvxViewPresenter>() ? Mvx.IoCProvider.Resolve<IMvxViewPresenter>() : null;

        public virtual Task<bool> Navigate(IMvxViewModel viewModel, IMvxBundle presentationBundle = null, CancellationToken token = default)
        {
            viewModel.Prepare();
            return Show(viewModel);
        }

        public virtual Task<bool> Navigate<TViewModel>(IMvxBundle presentationBundle = null, CancellationToken token = default) where TViewModel : IMvxViewModel =>
            Show(ViewModelLoader.LoadViewModel(new MvxViewModelRequest(typeof(TViewModel))));

        public virtual Task<TResult> Navigate<TResult>(IMvxViewModelResult<TResult> viewModel, IMvxBundle presentationBundle = null, CancellationToken token = default) =>
            ShowForResult(viewModel, viewModel.Prepare, token);

        public virtual Task<TResult> Navigate<TParameter, TResult>(IMvxViewModel<TParameter, TResult> viewModel, TParameter param, IMvxBundle presentationBundle = null, CancellationToken token = default) =>
            ShowForResult(viewModel, () => viewModel.Prepare(param), token);

        private async Task<TResult> ShowForResult<TResult>(IMvxViewModelResult<TResult> viewModel, System.Action prepare, CancellationToken token)
        {
            // Continuations run apart from Close, so the view is closed before the caller carries on.
            var closed = new TaskCompletionSource<TResult>(TaskCreationOptions.RunContinuationsAsynchronously);
            viewModel.CloseCompletionSource = closed;
            prepare();
            using (token.Register(() => Close(viewModel)))
            {
                await Show(viewModel);
                return await closed.Task;
            }
        }

        private async Task<bool> Show(IMvxViewModel viewModel)
        {
            var initialize = viewModel.Initialize();
            var presenter = Presenter;
            var shown = presenter == null || await presenter.Show(new MvxViewModelInstanceRequest(viewModel));
            await initialize;
            return shown;
        }

        public virtual async Task<bool> Close(IMvxViewModel viewModel, CancellationToken cancellationToken = default)
        {
            var closed = await CloseView(viewModel);
            (viewModel as MvxViewModel)?.CompleteWithoutResult();
            return closed;
        }

        public virtual async Task<bool> Close<TResult>(IMvxViewModelResult<TResult> viewModel, TResult result, CancellationToken cancellationToken = default)
        {
            viewModel.CloseCompletionSource?.TrySetResult(result);
            return await CloseView(viewModel);
        }

        private static Task<bool> CloseView(IMvxViewModel viewModel) => Presenter?.Close(viewModel) ?? Task.FromResult(true);
    }
}
