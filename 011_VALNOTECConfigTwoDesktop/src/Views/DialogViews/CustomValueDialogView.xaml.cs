namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class CustomValueDialogView
    {
        public CustomValueDialogView()
        {
            InitializeComponent();
        }
    }
}
