/*
 * Wraps a wall plug device as an observable holding its basic state and builds two automation
 * triggers: a switch trigger and a power consumption range trigger. Each UI list item's change
 * callback writes the user's choice into its paired event. Clone rebuilds from the same underlying
 * device, which recreates the triggers, and copies BasicState.
 */
using System.Collections.Generic;
using GaltaLio.Resources;
using GaltaLio.Utils;
using BrabeTia.MvvmApp.Models.ListModels;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Tcl.Domain.Events.Types.Zw;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
 public class SmartDeviceWallplugObservable : SmartDeviceObservable, ISmartDeviceBasic
 {
  private int _basicState;

  public int BasicState
  {
   get
   {
    return _basicState;
   }
   set
   {
    SetProperty(ref _basicState, value);
   }
  }

  public SmartDeviceWallplugObservable(SmartDeviceWallplug device) : base(device)
  {
   BasicState = device.BasicState;
   CreateDeviceTriggers(device);
  }

  private void CreateDeviceTriggers(GaltaLio.Domain.SmartDevices.SmartDevice device)
  {
   var wallplug = device as GaltaLio.Domain.SmartDevices.SmartDeviceWallplug;

   // Ids follow creation order: the switch item gets 0, the power item 1.
   int id = 0;

   // Create Events (connects Triggers with Wallplug device)
   var activeEvent = new SwitchEvent(device.Node);
   var powerEvent = new PowerLevelEvent(device.Node);

   // Create ListItemModels (UI models used to interact with device from app)
   var activeListItemModel = new CheckableListItemModel()
   {
    Text = Resource.Active,
    Id = id++
   };

   // The slider spans the plug's power range in whole watts, starting with both handles at the
   // limits.
   var powerListItemModel = new RangeSliderFloatingListItemModel()
   {
    Min = wallplug.PowerLevelMin,
    Max = wallplug.PowerLevelMax,
    Value = wallplug.PowerLevelMax,
    LowerValue = wallplug.PowerLevelMin,
    Text = Resource.PowerConsumption,
    Sufix = Resource.UnitWattSufix,
    TickFrequency = 1,
    SmallChange = 1,
    LargeChange = 10,
    Decimals = 0,
    Id = id++
   };

   activeListItemModel.ChangeStateAction = () =>
   {
    // Checked maps to 255 and unchecked to 0 in the switch event.
    activeEvent.Value = activeListItemModel.Checked ? 255 : 0;
   };

   powerListItemModel.ChangeStateAction = () =>
   {
    // Power bounds are scaled by ten and truncated to long, e.g. 150 W becomes 1500 and 12.5 W
    // becomes 125.
    powerEvent.LowerValue = (long)(powerListItemModel.LowerValue * 10);
    powerEvent.UpperValue = (long)(powerListItemModel.Value * 10);
   };

   // Replaces any existing trigger list, in the same order as the ids above.
   Triggers = new List<SmartHomeTriggerObservable>
   {
    SmartHomeObservableFactory.GetTriggerObservable(activeEvent, this, activeListItemModel),
    SmartHomeObservableFactory.GetTriggerObservable(powerEvent, this, powerListItemModel)
   };
  }

  public override object Clone()
  {
   var device = (BaseDevice as GaltaLio.Domain.SmartDevices.SmartDeviceWallplug);
   return new SmartDeviceWallplugObservable(device)
   {
    BasicState = BasicState
   };
  }
 }
}
