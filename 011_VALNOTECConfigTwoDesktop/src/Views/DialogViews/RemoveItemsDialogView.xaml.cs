namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class RemoveItemsDialogView
    {
        public RemoveItemsDialogView()
        {
            InitializeComponent();
        }
    }
}
