// Stand-in for MvvmCross.Platforms.Wpf.Views.IMvxWpfViewLoader: builds the view for a request. The
// view model comes from the core's IMvxViewModelLoader (the request's instance, or a new one), the
// view type from the IMvxViewsContainer lookup, and the view gets the view model as its ViewModel.
using System;
using System.Windows;
using MvvmCross.Exceptions;
using MvvmCross.ViewModels;
using MvvmCross.Views;

namespace MvvmCross.Platforms.Wpf.Views
{
    public interface IMvxWpfViewLoader
    {
        FrameworkElement CreateView(MvxViewModelRequest request);
    }

    public class MvxWpfViewLoader : IMvxWpfViewLoader
    {
        private readonly IMvxViewModelLoader _viewModelLoader;
        private readonly IMvxViewsContainer _views;

        public MvxWpfViewLoader(IMvxViewModelLoader viewModelLoader, IMvxViewsContainer views)
        {
            _viewModelLoader = viewModelLoader;
            _views = views;
        }

        public FrameworkElement CreateView(MvxViewModelRequest request)
        {
            var viewModel = _viewModelLoader.LoadViewModel(request);
            var viewType = _views.GetViewType(viewModel.GetType())
                ?? throw new MvxException($"No view is registered for {viewModel.GetType().Name}");
            var view = (FrameworkElement)Activator.CreateInstance(viewType);
            if (view is IMvxView mvxView)
                mvxView.ViewModel = viewModel;
            else
                view.DataContext = viewModel;
            return view;
        }
    }
}
