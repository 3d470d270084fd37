/*
 * Shows a dimmer's on/off state, level and change time as editable list items in ParametersGroup,
 * and writes them back to SmartDevice.BaseDevice when it is a SmartDeviceDimmer. Initialize fills
 * the items from the observable through UpdateViewWith, and SaveParameters copies the edited
 * values back. The change-time slider is shown and saved only when the device reports
 * IsDimmerTimeAvailable.
 */
using GaltaLio.DataContext;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using BrabeTia.MvvmApp.Models.ListModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartDeviceDimmerViewModel : SmartDeviceViewModel
    {
        private readonly CheckableListItemModel _basicState;
        private readonly SliderListItemModel _dimmerLevel;
        private readonly SliderListItemModel _dimmerChangeTime;

        public SmartDeviceDimmerViewModel(IDataContext context, ISmartDeviceService smartDeviceService, IAppConfigurationService appConfigurationService)
            : base(context, smartDeviceService, appConfigurationService)
        {
            _basicState = new CheckableListItemModel
            {
                Text = Resource.DimmerLight
            };

            // The level slider runs from 1 to 99 in steps of 1, or 10 for a large step, so a level
            // of 0 can't be picked here.
            _dimmerLevel = new SliderListItemModel
            {
                Text = Resource.DimmerLevel,
                Min = 1,
                Max = 99,
                SmallChange = 1,
                LargeChange = 10,
                Sufix = Resource.UnitPercentSufix
            };

            _dimmerChangeTime = new SliderListItemModel
            {
                Text = Resource.ChangeTime,
                Min = 0,
                Max = 255,
                SmallChange = 1,
                LargeChange = 10
            };

            InitializeGroups();
            AddActions();
        }

        private void InitializeGroups()
        {
            ParametersGroup.Items.Add(_basicState);
            ParametersGroup.Items.Add(_dimmerLevel);
            ParametersGroup.Items.Add(_dimmerChangeTime);
        }

        private void AddActions()
        {
        }

        public override void Initialize(SmartDeviceObservable smartDevice)
        {
            base.Initialize(smartDevice);
            // UpdateViewWith runs after base.Initialize, so the base setup is done before the
            // items are filled.
            UpdateViewWith(smartDevice);
        }

        protected override void UpdateViewWith(SmartDeviceObservable smartDevice)
        {
            base.UpdateViewWith(smartDevice);

            // Any other observable type keeps the items' previous values after the base update.
            if (!(smartDevice is SmartDeviceDimmerObservable dimmer))
            {
                return;
            }

            _dimmerLevel.Value = dimmer.DimmerLevel;
            // Any nonzero state counts as on, so a stored 99 shows as checked and is saved back as
            // 255.
            _basicState.Checked = dimmer.BasicState != 0;

            // The slider is hidden by default and is shown with its value only when BaseDevice is
            // a SmartDeviceDimmer with IsDimmerTimeAvailable set; a null or other BaseDevice falls
            // to false.
            _dimmerChangeTime.IsVisible = false;
            if ((SmartDevice.BaseDevice as SmartDeviceDimmer)?.IsDimmerTimeAvailable ?? false)
            {
                _dimmerChangeTime.IsVisible = true;
                _dimmerChangeTime.Value = dimmer.DimmerTime;
            }
        }

        protected override void SaveParameters()
        {
            base.SaveParameters();

            if (!(SmartDevice.BaseDevice is SmartDeviceDimmer smartDeviceDimmer))
            {
                return;
            }

            smartDeviceDimmer.BasicState = _basicState.Checked ? 255 : 0;
            smartDeviceDimmer.DimmerLevel = (int)_dimmerLevel.Value;

            // This uses the same check as UpdateViewWith, so a hidden change-time slider never
            // overwrites DimmerTime.
            if ((SmartDevice.BaseDevice as SmartDeviceDimmer)?.IsDimmerTimeAvailable ?? false)
            {
                smartDeviceDimmer.DimmerTime = (int)_dimmerChangeTime.Value;
            }
        }
    }
}
