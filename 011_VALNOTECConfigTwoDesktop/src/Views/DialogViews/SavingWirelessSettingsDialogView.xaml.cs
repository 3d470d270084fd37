namespace VALNOTEC.Config.Two.Desktop.Views
{
    public partial class SavingWirelessSettingsDialogView
    {
        public SavingWirelessSettingsDialogView()
        {
            InitializeComponent();
        }
    }
}
