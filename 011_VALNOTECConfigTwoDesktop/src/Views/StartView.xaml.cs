using MvvmCross.Platforms.Wpf.Views;
namespace VALNOTEC.Config.Two.Desktop.Views
{
    /// <summary>
    /// Interaction logic for StartView.xaml
    /// </summary>
    public partial class StartView : MvxWpfView
    {
        public StartView()
        {
            // Builds the XAML-defined start UI; all behaviour sits in its view model.
            InitializeComponent();
        }
    }
}
