namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class ConfirmationDialogView
    {
        public ConfirmationDialogView()
        {
            InitializeComponent();
        }
    }
}
