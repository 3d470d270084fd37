/*
 * WPF view for search, with no code-behind beyond loading its XAML.
 */
using MvvmCross.Platforms.Wpf.Views;
using System.Windows;
namespace VALNOTEC.Config.Two.Desktop.Views
{
    /// <summary>
    /// Interaction logic for SearchView.xaml
    /// </summary>
    public partial class SearchView : MvxWpfView
    {
        public SearchView()
        {
            InitializeComponent();
        }
    }
}
