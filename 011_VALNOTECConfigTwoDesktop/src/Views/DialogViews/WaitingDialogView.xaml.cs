namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class WaitingDialogView
    {
        public WaitingDialogView()
        {
            InitializeComponent();
        }
    }
}
