/*
 * Shows a PIR sensor's violation state as an editable check box in ParametersGroup and its alarm
 * state as a read-only label in StatusOptionsGroup. Initialize fills both from a
 * SmartDevicePIRObservable through UpdateViewWith. SaveParameters writes only the check box back,
 * and only when SmartDevice.BaseDevice is a SmartDevicePIR.
 */
using GaltaLio.DataContext;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.ViewModels;
using BrabeTia.MvvmApp.Models.ListModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartDevicePIRViewModel : SmartDeviceViewModel
    {
        private readonly CheckableListItemModel _basicState;
        private readonly LabelInlineListItemModel _alarmState;

        public SmartDevicePIRViewModel(IDataContext context, ISmartDeviceService smartDeviceService, IAppConfigurationService appConfigurationService)
            : base(context, smartDeviceService, appConfigurationService)
        {
            _basicState = new CheckableListItemModel
            {
                Text = Resource.Violation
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
            ParametersGroup.Items.Add(_basicState);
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

            // Other observable types leave both items unchanged after the base update.
            if (!(smartDevice is SmartDevicePIRObservable PIRObservable))
            {
                return;
            }

            // Any nonzero state shows as checked.
            _basicState.Checked = PIRObservable.BasicState != 0;

            // AlarmState 0 shows Off and any other value shows Tamper; this label is never saved.
            _alarmState.Text = PIRObservable.AlarmState == 0
                               ? Resource.Off
                               : Resource.Tamper;
        }

        protected override void SaveParameters()
        {
            base.SaveParameters();

            // A BaseDevice that is null or of another type means only the base save is done.
            if (!(SmartDevice.BaseDevice is SmartDevicePIR PirSmartDevice))
            {
                return;
            }

            // Checked is stored as 255 and unchecked as 0, so a read value such as 1 comes back as
            // 255 after a save.
            PirSmartDevice.BasicState = _basicState.Checked ? 255 : 0;
        }
    }
}
