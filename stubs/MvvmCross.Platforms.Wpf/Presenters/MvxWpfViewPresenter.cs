// Stand-in for MvvmCross.Platforms.Wpf.Presenters: IMvxWpfViewPresenter and MvxWpfViewPresenter.
// Show builds the view through the IMvxWpfViewLoader; a window is shown on its own, any other view
// becomes the content of the root control. Close closes the view model's window, or takes its view
// out of the root (the view shown before it comes back) and destroys the view model.
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using MvvmCross.Platforms.Wpf.Views;
using MvvmCross.Presenters;
using MvvmCross.ViewModels;
using MvvmCross.Views;

namespace MvvmCross.Platforms.Wpf.Presenters
{
    public interface IMvxWpfViewPresenter : IMvxViewPresenter
    {
    }

    public class MvxWpfViewPresenter : IMvxWpfViewPresenter
    {
        private readonly ContentControl _root;
        private readonly List<FrameworkElement> _contentViews = new List<FrameworkElement>();

        public MvxWpfViewPresenter(ContentControl root)
        {
            _root = root;
        }

        public virtual Task<bool> Show(MvxViewModelRequest request)
        {
            var view = Mvx.IoCProvider.Resolve<IMvxWpfViewLoader>().CreateView(request);
            if (view is Window window)
            {
                window.Show();
            }
            else
            {
                _contentViews.Add(view);
                _root.Content = view;
            }
            return Task.FromResult(true);
        }

        public virtual Task<bool> Close(IMvxViewModel viewModel)
        {
            var window = Application.Current?.Windows.OfType<Window>().FirstOrDefault(w => ViewModelOf(w) == viewModel);
            if (window != null)
            {
                // The window gives the view model its last calls when it closes.
                window.Close();
                return Task.FromResult(true);
            }

            var view = _contentViews.LastOrDefault(v => ViewModelOf(v) == viewModel);
            if (view == null)
                return Task.FromResult(false);
            _contentViews.Remove(view);
            if (_root.Content == view)
                _root.Content = _contentViews.LastOrDefault();
            viewModel.ViewDestroy(true);
            return Task.FromResult(true);
        }

        private static IMvxViewModel ViewModelOf(FrameworkElement view) => (view as IMvxView)?.ViewModel ?? view.DataContext as IMvxViewModel;
    }
}
