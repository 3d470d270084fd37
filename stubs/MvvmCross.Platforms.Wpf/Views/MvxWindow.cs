// Stand-in for MvvmCross.Platforms.Wpf.Views.MvxWindow: a window showing a view model (its
// DataContext). The view model hears ViewAppearing and ViewAppeared when the window is loaded, and
// ViewDisappeared then ViewDestroy when it is closed. The first MvxWindow of an MvxApplication runs
// the program's setup as it is initialized, with itself as the root of the views.
using System;
using System.Windows;
using MvvmCross.ViewModels;
using MvvmCross.Views;

namespace MvvmCross.Platforms.Wpf.Views
{
    public class MvxWindow : Window, IMvxView
    {
        public MvxWindow()
        {
            Loaded += (s, e) =>
            {
                ViewModel?.ViewAppearing();
                ViewModel?.ViewAppeared();
            };
            Closed += (s, e) =>
            {
                ViewModel?.ViewDisappeared();
                ViewModel?.ViewDestroy(true);
            };
        }

        public IMvxViewModel ViewModel
        {
            get => DataContext as IMvxViewModel;
            set => DataContext = value;
        }

        protected override void OnInitialized(EventArgs e)
        {
            base.OnInitialized(e);
            (Application.Current as MvxApplication)?.RunSetup(this);
        }
    }
}
