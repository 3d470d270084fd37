/*
 * Wraps a thermostat device as an observable with its current temperature, setpoint and power
 * level, and builds its automation triggers. Each trigger pairs a device event with a UI list item
 * whose change callback writes the user's values into that event, so the event holds the condition
 * the user set. Clone rebuilds from the same underlying device and copies the two temperatures.
 */
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Resources;
using GaltaLio.Utils;
using BrabeTia.MvvmApp.Models.ListModels;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Tcl.Domain.Events.Types.Zw;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
 public class SmartDeviceThermostatObservable : SmartDeviceObservable
 {
  private double _temperatureCurrent;

  public double TemperatureCurrent
  {
   get
   {
    return _temperatureCurrent;
   }
   set
   {
    SetProperty(ref _temperatureCurrent, value);
   }
  }

  private double _temperatureSet;

  public double TemperatureSet
  {
   get
   {
    return _temperatureSet;
   }
   set
   {
    SetProperty(ref _temperatureSet, value);
   }
  }

  private int _powerLevel;

  public int PowerLevel
  {
   get
   {
    return _powerLevel;
   }
   set
   {
    SetProperty(ref _powerLevel, value);
   }
  }

  public SmartDeviceThermostatObservable(SmartDeviceThermostat device) : base(device)
  {
   TemperatureCurrent = device.TemperatureCurrent;
   TemperatureSet = device.TemperatureSet;
   PowerLevel = device.PowerLevel;
   // Triggers are built after the properties are set and are recreated from scratch for every
   // instance, clones included.
   CreateDeviceTriggers(device);
  }

  private void CreateDeviceTriggers(GaltaLio.Domain.SmartDevices.SmartDevice device)
  {
   var thermostat = device as GaltaLio.Domain.SmartDevices.SmartDeviceThermostat;

   // List item ids are handed out in creation order: setpoint 0, temperature 1, battery 2, mode 3.
   int id = 0;

   // Create Events (connects Triggers with Thermostat device)
   var setpointEvent = new SetpointEvent(device.Node);
   var temperatureEvent = new TemperatureEvent(device.Node);
   var batteryLevelEvent = new BatteryLevelEvent(device.Node);
   var thermostatModeEvent = new ThermostatModeEvent(device.Node);

   // Create ListItemModels (UI models used to interact with device from app)
   RangeSliderFloatingListItemModel setpointListItemModel = new RangeSliderFloatingListItemModel()
   {
    Min = thermostat.TemperatureMin,
    Max = thermostat.TemperatureMax,
    Value = thermostat.TemperatureMax,
    LowerValue = thermostat.TemperatureMin,
    Text = Resource.ThermostatSetTemperatureChanged,
    Sufix = Resource.UnitCelsiusSufix,
    TickFrequency = 0.5,
    SmallChange = 1d,
    LargeChange = 5d,
    Decimals = 1,
    Id = id++
   };

   // Same range and step settings as the setpoint slider, starting at the thermostat's full span;
   // only the label and the event it feeds differ.
   RangeSliderFloatingListItemModel temperatureListItemModel = new RangeSliderFloatingListItemModel()
   {
    Min = thermostat.TemperatureMin,
    Max = thermostat.TemperatureMax,
    Value = thermostat.TemperatureMax,
    LowerValue = thermostat.TemperatureMin,
    Text = Resource.ThermostatCurrentTemperatureChanged,
    Sufix = Resource.UnitCelsiusSufix,
    TickFrequency = 0.5,
    SmallChange = 1d,
    LargeChange = 5d,
    Decimals = 1,
    Id = id++
   };

   // The battery threshold uses a fixed 0 to 100 percent integer slider, so its values reach the
   // event unscaled.
   RangeSliderListItemModel batteryLevelListItemModel = new RangeSliderListItemModel()
   {
    Min = 0,
    Max = 100,
    Value = 100,
    LowerValue = 0,
    Text = Resource.BatteryLevel,
    Sufix = Resource.UnitPercentSufix,
    Id = id++
   };

   // The mode list holds every value of the event's Mode enum, boxed as objects for the combo box.
   ComboBoxListItemModel thermostatModeListItemModel = new ComboBoxListItemModel()
   { Text = Resource.Mode,
    ComboBoxItems = ((ThermostatModeEvent.Mode[])System.Enum.GetValues(typeof(ThermostatModeEvent.Mode))).Cast<object>().ToList(),
    Id = id++
   };

   // Slider values are multiplied by ten and truncated to long, so 21.5 becomes 215 and 21.57 also
   // becomes 215.
   setpointListItemModel.ChangeStateAction = () =>
   {
    setpointEvent.LowerValue = (long)(setpointListItemModel.LowerValue * 10);
    setpointEvent.UpperValue = (long)(setpointListItemModel.Value * 10);
   };

   temperatureListItemModel.ChangeStateAction = () =>
   {
    temperatureEvent.LowerValue = (long)(temperatureListItemModel.LowerValue * 10);
    temperatureEvent.UpperValue = (long)(temperatureListItemModel.Value * 10);
   };

   batteryLevelListItemModel.ChangeStateAction = () =>
   {
    batteryLevelEvent.LowerValue = batteryLevelListItemModel.LowerValue;
    batteryLevelEvent.UpperValue = batteryLevelListItemModel.Value;
   };

   thermostatModeListItemModel.ChangeStateAction = () =>
   {
    // The selected item is unboxed straight to int, so it must be one of the Mode values placed in
    // ComboBoxItems.
    thermostatModeEvent.Value = (int)thermostatModeListItemModel.SelectedItem;
   };

   // Replaces any existing trigger list; the order matches the item ids assigned above.
   Triggers = new List<SmartHomeTriggerObservable>
   {
    SmartHomeObservableFactory.GetTriggerObservable(setpointEvent, this, setpointListItemModel),
    SmartHomeObservableFactory.GetTriggerObservable(temperatureEvent, this, temperatureListItemModel),
    SmartHomeObservableFactory.GetTriggerObservable(batteryLevelEvent, this, batteryLevelListItemModel),
    SmartHomeObservableFactory.GetTriggerObservable(thermostatModeEvent, this, thermostatModeListItemModel)
   };
  }

  /// <summary>
  /// PowerLevel comes from the device through the constructor, while both temperatures come from
  /// this instance, so edits to them carry over to the copy.
  /// </summary>
  public override object Clone()
  {
   var device = (BaseDevice as GaltaLio.Domain.SmartDevices.SmartDeviceThermostat);
   return new SmartDeviceThermostatObservable(device)
   {
    TemperatureSet = TemperatureSet,
    TemperatureCurrent = TemperatureCurrent
   };
  }
 }
}
