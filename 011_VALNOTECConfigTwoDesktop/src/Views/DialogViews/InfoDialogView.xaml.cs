namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class InfoDialogView
    {
        public InfoDialogView()
        {
            InitializeComponent();
        }
    }
}
