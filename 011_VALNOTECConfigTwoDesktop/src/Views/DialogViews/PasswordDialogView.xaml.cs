namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class PasswordDialogView
    {
        public PasswordDialogView()
        {
            InitializeComponent();
        }
    }
}
