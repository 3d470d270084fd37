/*
 * Shows a thermostat's set temperature as an editable slider, and its current temperature and
 * battery level as labels that appear in StatusOptionsGroup only when the readings allow.
 * Initialize narrows the slider to the device's TemperatureMin and TemperatureMax before
 * UpdateViewWith fills it. On every call, UpdateViewWith maps the raw readings to text and adds or
 * removes the two labels, checking Contains so neither is listed twice. SaveParameters writes only
 * the set temperature back to the SmartDeviceThermostat.
 */
using GaltaLio.DataContext;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using System.Globalization;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartDeviceThermostatViewModel : SmartDeviceViewModel
    {
        private readonly SliderFloatingListItemModel _temperatureSet;
        private readonly LabelInlineListItemModel _temperatureCurrent;
        private readonly LabelInlineListItemModel _powerLevel;

        public SmartDeviceThermostatViewModel(IDataContext context, ISmartDeviceService smartDeviceService, IAppConfigurationService appConfigurationService)
            : base(context, smartDeviceService, appConfigurationService)
        {
            // The 0 to 40 bounds apply only until Initialize replaces them with the device's own
            // limits; ticks fall every 0.5 degree.
            _temperatureSet = new SliderFloatingListItemModel
            {
                Text = Resource.TemperatureSet,
                Sufix = Resource.UnitCelsiusSufix,
                Min = 0,
                Max = 40,
                TickFrequency = 0.5,
                SmallChange = 1,
                LargeChange = 5
            };
            _temperatureCurrent = new LabelInlineListItemModel
            {
                Header = $"{Resource.TemperatureCurrent} {Resource.UnitCelsiusSufix}",
                Text = Resource.TemperatureSensorNotPaired
            };

            // Neither this label nor the current-temperature label is added here; UpdateViewWith
            // adds each one when a reading calls for it.
            _powerLevel = new LabelInlineListItemModel
            {
                Header = $"{Resource.BatteryLevel} {Resource.UnitPercentSufix}",
                Text = string.Empty
            };

            InitializeGroups();
            AddActions();
        }

        private void AddActions()
        {
        }

        private void InitializeGroups()
        {
            ParametersGroup.Items.Add(_temperatureSet);
        }

        public override void Initialize(SmartDeviceObservable smartDevice)
        {
            base.Initialize(smartDevice);
            // The limits are set before UpdateViewWith, so the slider already has the device's
            // range when its value is assigned.
            _temperatureSet.Min = (SmartDevice.BaseDevice as SmartDeviceThermostat).TemperatureMin;
            _temperatureSet.Max = (SmartDevice.BaseDevice as SmartDeviceThermostat).TemperatureMax;
            UpdateViewWith(smartDevice);
        }

        protected override void UpdateViewWith(SmartDeviceObservable smartDevice)
        {
            base.UpdateViewWith(smartDevice);

            if (!(smartDevice is SmartDeviceThermostatObservable thermostat))
            {
                return;
            }

            _temperatureSet.Value = thermostat.TemperatureSet;
            // A reading of 270 or more shows UnknownState and exactly 0 shows
            // TemperatureSensorNotPaired; any other reading is formatted by
            // StaticConverters.AsFloatingPoint.
            if (thermostat.TemperatureCurrent >= 270)
            {
                _temperatureCurrent.Text = Resource.UnknownState.ToString(CultureInfo.CurrentCulture);
            }
            else if (thermostat.TemperatureCurrent == 0)
            {
                _temperatureCurrent.Text = Resource.TemperatureSensorNotPaired.ToString(CultureInfo.CurrentCulture);
            }
            else
            {
                _temperatureCurrent.Text = StaticConverters.AsFloatingPoint(thermostat.TemperatureCurrent);
            }

            // A negative reading removes the label, so its text is set but not shown; 0 and
            // readings of 270 or more stay listed with their status text.
            if (thermostat.TemperatureCurrent >= 0)
            {
                if (!StatusOptionsGroup.Items.Contains(_temperatureCurrent))
                {
                    StatusOptionsGroup.Items.Add(_temperatureCurrent);
                }
            }
            else
            {
                StatusOptionsGroup.Items.Remove(_temperatureCurrent);
            }
            // A level of 0 or less removes the label; 254 shows UnknownState, 255 shows
            // LowBatteryLevelWarning, and other values such as 80 show as the plain number.
            if (thermostat.PowerLevel > 0)
            {
                _powerLevel.Text = thermostat.PowerLevel switch
                {
                    254 => Resource.UnknownState.ToString(CultureInfo.CurrentCulture),
                    255 => Resource.LowBatteryLevelWarning.ToString(CultureInfo.CurrentCulture),
                    _ => $"{thermostat.PowerLevel}"
                };

                if (!StatusOptionsGroup.Items.Contains(_powerLevel))
                {
                    StatusOptionsGroup.Items.Add(_powerLevel);
                }
            }
            else
            {
                StatusOptionsGroup.Items.Remove(_powerLevel);
            }
        }

        protected override void SaveParameters()
        {
            base.SaveParameters();

            if (!(SmartDevice.BaseDevice is SmartDeviceThermostat smartDeviceThermostat))
            {
                return;
            }

            // Current temperature and battery level are display only and are not saved.
            smartDeviceThermostat.TemperatureSet = _temperatureSet.Value;
        }
    }
}
