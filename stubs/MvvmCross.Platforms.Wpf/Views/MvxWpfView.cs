// Stand-in for MvvmCross.Platforms.Wpf.Views.MvxWpfView: a user control showing a view model (its
// DataContext), which hears ViewAppearing and ViewAppeared when the control is loaded and
// ViewDisappeared when it is unloaded. Dispose stops those calls.
using System;
using System.Windows;
using System.Windows.Controls;
using MvvmCross.ViewModels;
using MvvmCross.Views;

namespace MvvmCross.Platforms.Wpf.Views
{
    public class MvxWpfView : UserControl, IMvxView, IDisposable
    {
        public MvxWpfView()
        {
            Loaded += OnViewLoaded;
            Unloaded += OnViewUnloaded;
        }

        public IMvxViewModel ViewModel
        {
            get => DataContext as IMvxViewModel;
            set => DataContext = value;
        }

        public void Dispose()
        {
            Dispose(true);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (!disposing)
                return;
            Loaded -= OnViewLoaded;
            Unloaded -= OnViewUnloaded;
        }

        private void OnViewLoaded(object sender, RoutedEventArgs e)
        {
            ViewModel?.ViewAppearing();
            ViewModel?.ViewAppeared();
        }

        private void OnViewUnloaded(object sender, RoutedEventArgs e)
        {
            ViewModel?.ViewDisappeared();
        }
    }
}
