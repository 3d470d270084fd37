using MvvmCross.Platforms.Wpf.Views;
using VALNOTEC.Config.Two.Core.Attributes;

namespace VALNOTEC.Config.Two.Views
{
    [Dialog]
    public partial class ReportIssueDesktopView : MvxWpfView
    {
        public ReportIssueDesktopView()
        {
            InitializeComponent();
        }
    }
}
