/*
 * Shows a door or window sensor's violation and alarm states as read-only inline labels in
 * StatusOptionsGroup. Initialize fills them through UpdateViewWith from a
 * SmartDeviceDoorWindowObservable. SaveParameters adds nothing to the base save, because neither
 * label holds an editable value.
 */
using GaltaLio.DataContext;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using BrabeTia.MvvmApp.Models.ListModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartDeviceDoorWindowViewModel : SmartDeviceViewModel
    {
        private readonly LabelInlineListItemModel _basicState;
        private readonly LabelInlineListItemModel _alarmState;

        public SmartDeviceDoorWindowViewModel(IDataContext context, ISmartDeviceService smartDeviceService, IAppConfigurationService appConfigurationService)
            : base(context, smartDeviceService, appConfigurationService)
        {
            // The starting texts Yes and Tamper stay until UpdateViewWith runs with a door/window
            // observable.
            _basicState = new LabelInlineListItemModel
            {
                Header = Resource.Violation,
                Text = Resource.Yes
            };

            _alarmState = new LabelInlineListItemModel
            {
                Header = Resource.Alarm,
                Text = Resource.Tamper
            };

            InitializeGroups();
            AddActions();
        }

        private void InitializeGroups()
        {
            StatusOptionsGroup.Items.Add(_basicState);
            StatusOptionsGroup.Items.Add(_alarmState);
        }

        private void AddActions()
        {
        }

        public override void Initialize(SmartDeviceObservable smartDevice)
        {
            base.Initialize(smartDevice);
            UpdateViewWith(smartDevice);
        }

        protected override void UpdateViewWith(SmartDeviceObservable smartDevice)
        {
            base.UpdateViewWith(smartDevice);

            // Other observable types leave both labels unchanged.
            if (!(smartDevice is SmartDeviceDoorWindowObservable doorWindow))
            {
                return;
            }

            // Only 0 maps to No1; every other value, such as 1 or 255, shows Yes.
            _basicState.Text = doorWindow.BasicState == 0
                               ? Resource.No1
                               : Resource.Yes;

            // AlarmState 0 shows Off, and any other value shows Tamper.
            _alarmState.Text = doorWindow.AlarmState == 0
                               ? Resource.Off
                               : Resource.Tamper;
        }

        protected override void SaveParameters()
        {
            base.SaveParameters();
        }
    }
}
