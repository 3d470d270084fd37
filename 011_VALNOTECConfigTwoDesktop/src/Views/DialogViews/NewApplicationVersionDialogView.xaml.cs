namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class NewApplicationVersionDialogView
    {
        public NewApplicationVersionDialogView()
        {
            InitializeComponent();
        }
    }
}
