/*
 * Common bases for the app's view models: a plain one built on MvxViewModel and a typed one with a
 * parameter and a result. Closing either one cancels and replaces its cancellation source,
 * publishes a CloseDialogMessage naming the hosting model, then asks the navigation service to
 * close it. The plain base gets its services in the constructor and owns subscription tokens that
 * Dispose releases. The typed base resolves its services in Initialize, so its service members
 * stay null until MvvmCross runs that step.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    using BrabeTia.MvvmApp.Messages;
    using MvvmCross;
    using MvvmCross.Commands;
    using MvvmCross.Navigation;
    using MvvmCross.Plugin.Messenger;
    using MvvmCross.ViewModels;
    using NLog;
    using System;
    using System.Collections.Generic;
    using System.Threading.Tasks;

    public abstract class BaseViewModel : MvxViewModel, IDisposable
    {
        /// <summary>
        /// Messenger subscriptions owned by this view model; Dispose(true) disposes each one, and
        /// both Dispose paths drop the list.
        /// </summary>
        protected ICollection<MvxSubscriptionToken> _subscriptionTokens;
        protected Logger _logger;

        public IMvxCommandCollection Commands { get; }

        protected IMvxNavigationService _navigationService { get; }

        protected IMvxViewModelLoader _loaderService { get; }

        protected IMvxMessenger _messenger { get; private set; }

        public virtual string Title { get; set; } = string.Empty;

        public System.Threading.CancellationTokenSource TokenSource { get; set; }

        /// <summary>
        /// Sent as the second argument of every CloseDialogMessage; it is null unless the opener
        /// sets it.
        /// </summary>
        public MvxViewModel HostingModel { get; set; }

        protected BaseViewModel(IMvxNavigationService navigationService, IMvxMessenger messenger)
        {
            TokenSource = new System.Threading.CancellationTokenSource();
            Commands = new MvxCommandCollectionBuilder().BuildCollectionFor(this);
            _navigationService = navigationService;
            _messenger = messenger;
            // The loader always comes from the container, even when the other services are passed
            // in.
            _loaderService = Mvx.IoCProvider.Resolve<IMvxViewModelLoader>();
            _subscriptionTokens = new List<MvxSubscriptionToken>();
            _logger = LogManager.GetCurrentClassLogger();
        }

        /// <summary>
        /// The parameterless path pulls both services from the IoC container.
        /// </summary>
        protected BaseViewModel() : this(Mvx.IoCProvider.Resolve<IMvxNavigationService>(), Mvx.IoCProvider.Resolve<IMvxMessenger>())
        {
        }

        public virtual async Task CloseCommand()
        {
            // Cancel first so any work watching the old token is signalled, then install a fresh
            // source so the view model can start new work after closing.
            TokenSource?.Cancel();
            TokenSource = new System.Threading.CancellationTokenSource();
            // The close message goes out before the navigation close is awaited.
            _messenger.Publish(new CloseDialogMessage(this, HostingModel));
            await _navigationService.Close(this);
        }

        /// <summary>
        /// Default hooks: both RenavigateAction overloads yield a boxed false and BeforeNavigate
        /// yields true; subclasses override them.
        /// </summary>
        public virtual async Task<object> RenavigateAction()
        {
            return await Task.FromResult(false);
        }

        public virtual async Task<object> RenavigateAction(object param)
        {
            return await Task.FromResult(false);
        }

        public virtual async Task<bool> BeforeNavigate()
        {
            return await Task.FromResult(true);
        }

        public virtual bool Renavigate { get; }

        #region IDisposable Support

        private bool disposedValue;

        /// <summary>
        /// disposedValue turns repeated calls into no-ops. Only the disposing path disposes the
        /// tokens; the finalizer path only drops the list reference.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposedValue)
            {
                if (disposing)
                {
                    foreach (var item in _subscriptionTokens)
                        item.Dispose();
                    _subscriptionTokens.Clear();
                }

                _subscriptionTokens = null;
                disposedValue = true;
            }
        }

        ~BaseViewModel()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
        }

        #endregion
    }

    public abstract class BaseViewModel<TParameter, TResult> : MvxViewModel<TParameter, TResult>
    {
        public System.Threading.CancellationTokenSource TokenSource { get; set; }

        public MvxViewModel HostingModel { get; set; }

        public IMvxCommandCollection Commands { get; private set; }

        protected IMvxNavigationService _navigationService { get; private set; }

        protected IMvxViewModelLoader _loaderService { get; private set; }

        protected IMvxMessenger _messenger { get; set; }

        protected Logger _logger { get; private set; }

        /// <summary>
        /// Must run before CloseCommand, because _messenger and _navigationService are assigned
        /// only here.
        /// </summary>
        public override Task Initialize()
        {
            TokenSource = new System.Threading.CancellationTokenSource();
            Commands = new MvxCommandCollectionBuilder().BuildCollectionFor(this);
            _navigationService = Mvx.IoCProvider.Resolve<IMvxNavigationService>();
            _loaderService = Mvx.IoCProvider.Resolve<IMvxViewModelLoader>();
            _logger = LogManager.GetCurrentClassLogger();
            _messenger = Mvx.IoCProvider.Resolve<IMvxMessenger>();
            return base.Initialize();
        }

        public virtual string Title { get; set; } = string.Empty;
        protected BaseViewModel()
        {
        }

        public virtual async Task CloseCommand()
        {
            // default(TResult) is null for reference results and zero for numeric ones; for
            // example, 0 for long.
            await CloseCommand(default(TResult));
        }

        public virtual async Task CloseCommand(TResult result)
        {
            TokenSource?.Cancel();
            TokenSource = new System.Threading.CancellationTokenSource();
            _messenger.Publish(new CloseDialogMessage(this, HostingModel));
            // The result goes back to whoever awaited the typed Navigate call for this view model.
            await _navigationService.Close(this, result);
        }
    }
}
