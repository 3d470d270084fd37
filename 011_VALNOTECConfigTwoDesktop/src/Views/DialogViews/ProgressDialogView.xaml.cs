namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class ProgressDialogView
    {
        public ProgressDialogView()
        {
            InitializeComponent();
        }
    }
}
