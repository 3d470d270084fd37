// Stand-in for MvvmCross.Platforms.Wpf.Core.MvxWpfSetup: start-up of a WPF program. Run makes the
// container, registers the WPF services (UI-thread dispatcher, native colours, view loader, the
// presenter made by CreateViewPresenter for the root control), then creates and initializes the
// application, builds the view lookup and runs the app start.
using System;
using System.Threading.Tasks;
using System.Windows.Controls;
using System.Windows.Threading;
using MvvmCross.Base;
using MvvmCross.Core;
using MvvmCross.IoC;
using MvvmCross.Platforms.Wpf.Presenters;
using MvvmCross.Platforms.Wpf.Views;
using MvvmCross.Plugin.Color;
using MvvmCross.Presenters;
using MvvmCross.ViewModels;

namespace MvvmCross.Platforms.Wpf.Core
{
    public abstract class MvxWpfSetup : MvxSetup
    {
        /// <summary>Runs the whole start-up; root is the control the presenter shows content in.</summary>
        public virtual void Run(ContentControl root)
        {
            InitializePrimary();
            var ioc = Mvx.IoCProvider;
            ioc.RegisterSingleton<IMvxMainThreadAsyncDispatcher>(new MvxWpfMainThreadDispatcher(root.Dispatcher));
            ioc.RegisterSingleton<IMvxNativeColor>(new MvxWpfColor());
            ioc.LazyConstructAndRegisterSingleton<IMvxWpfViewLoader, MvxWpfViewLoader>();
            var presenter = CreateViewPresenter(root);
            if (!ioc.CanResolve<IMvxWpfViewPresenter>())
                ioc.RegisterSingleton(presenter);
            // Navigation may run on any thread; views are made and shown on the UI thread.
            ioc.RegisterSingleton<IMvxViewPresenter>(new UiThreadPresenter(root.Dispatcher, presenter));
            InitializeSecondary();
            Start();
        }

        protected virtual IMvxWpfViewPresenter CreateViewPresenter(ContentControl root) => new MvxWpfViewPresenter(root);

        private sealed class UiThreadPresenter : IMvxViewPresenter
        {
            private readonly Dispatcher _dispatcher;
            private readonly IMvxViewPresenter _presenter;

            public UiThreadPresenter(Dispatcher dispatcher, IMvxViewPresenter presenter)
            {
                _dispatcher = dispatcher;
                _presenter = presenter;
            }

            public Task<bool> Show(MvxViewModelRequest request) => OnUiThread(() => _presenter.Show(request));

            public Task<bool> Close(IMvxViewModel viewModel) => OnUiThread(() => _presenter.Close(viewModel));

            private Task<bool> OnUiThread(Func<Task<bool>> action) =>
                _dispatcher.CheckAccess() ? action() : _dispatcher.InvokeAsync(action).Task.Unwrap();
        }
    }

    /// <summary>Runs actions on the WPF UI thread: at once when called there, else through its dispatcher.</summary>
    public class MvxWpfMainThreadDispatcher : IMvxMainThreadAsyncDispatcher
    {
        private readonly Dispatcher _dispatcher;

        public MvxWpfMainThreadDispatcher(Dispatcher dispatcher)
        {
            _dispatcher = dispatcher;
        }

        public Task ExecuteOnMainThreadAsync(Action action, bool maskExceptions = true) =>
            ExecuteOnMainThreadAsync(() => { action(); return Task.CompletedTask; }, maskExceptions);

        public async Task ExecuteOnMainThreadAsync(Func<Task> action, bool maskExceptions = true)
        {
            try
            {
                if (_dispatcher.CheckAccess())
                    await action();
                else
                    await _dispatcher.InvokeAsync(action).Task.Unwrap();
            }
            catch (Exception) when (maskExceptions)
            {
            }
        }
    }

    /// <summary>The Color plugin's WPF side: System.Drawing.Color to System.Windows.Media.Color.</summary>
    public class MvxWpfColor : IMvxNativeColor
    {
        public object ToNative(System.Drawing.Color color) => System.Windows.Media.Color.FromArgb(color.A, color.R, color.G, color.B);
    }
}
