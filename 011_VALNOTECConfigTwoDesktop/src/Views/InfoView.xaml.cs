/*
 * Shows the info dialog and opens its hyperlink's target with the system's default handler, on a
 * click and when Space is released on the link.
 */
using System.Diagnostics;
using System.Windows.Input;
using System.Windows.Navigation;
using VALNOTEC.Config.Two.Core.Attributes;
using MvvmCross.Platforms.Wpf.Views;


namespace VALNOTEC.Config.Two.Desktop.Views
{
    [Dialog]
    public partial class InfoView : MvxWpfView
    {
        public InfoView()
        {
            InitializeComponent();
        }

        private void Hyperlink_RequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            Process.Start(new ProcessStartInfo(e.Uri.AbsoluteUri));
            // Marking the event handled stops WPF from also trying to navigate itself.
            e.Handled = true;
        }

        private void Hyperlink_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Space)
            {
                Hyperlink_RequestNavigate(sender, new RequestNavigateEventArgs(VALNOTEC_Hyperlink.NavigateUri, ""));
            }
        }
    }
}
