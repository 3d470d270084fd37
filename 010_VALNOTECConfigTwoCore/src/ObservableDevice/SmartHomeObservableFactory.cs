/*
 * Maps smart-home domain objects onto their observable and view-model counterparts, dispatching on
 * the device class or the event name. A smart device is first wrapped in a class-specific
 * observable, and that observable can then yield a view model, a Z-Wave action reproducing its
 * current state, or a trigger describing a Z-Wave event with lazily built detail text. Classes or
 * events without a dedicated case fall back to the base observable and view model, are rejected
 * for actions, or yield no trigger.
 */
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.ListModels.Wrappers;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Tcl.Domain.Actions.Types;
using GaltaLio.Tcl.Domain.Actions.Types.ZWave;
using GaltaLio.Tcl.Domain.Events;
using GaltaLio.Tcl.Domain.Events.Types;
using GaltaLio.Tcl.Domain.Events.Types.Zw;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.ViewModels;
using MvvmCross;
using System;

namespace VALNOTEC.Config.Two.Core.ObservableDevice
{
    public static class SmartHomeObservableFactory
    {
        /// <summary>
        /// Resolved once in the static constructor on first use of the class, so the service must
        /// be registered in the IoC container by then; GetActionObservable uses it to name actions.
        /// </summary>
        private static readonly ISmartHomeService _smartHomeService;

        static SmartHomeObservableFactory()
        {
            _smartHomeService = Mvx.IoCProvider.Resolve<ISmartHomeService>();
        }

        /// <summary>
        /// Picks the observable subclass by Class; the as-cast yields null when the instance is not
        /// of the matching domain type, and unmatched classes get the base SmartDeviceObservable.
        /// </summary>
        public static SmartDeviceObservable GetObservableDevice(SmartDevice smartDevice)
        {
            switch (smartDevice.Class)
            {
                case SmartDeviceClass.DoorWindow:
                    return new SmartDeviceDoorWindowObservable(smartDevice as SmartDeviceDoorWindow);

                case SmartDeviceClass.Thermostat:
                    return new SmartDeviceThermostatObservable(smartDevice as SmartDeviceThermostat);

                case SmartDeviceClass.Wallplug:
                    return new SmartDeviceWallplugObservable(smartDevice as SmartDeviceWallplug);

                case SmartDeviceClass.Dimmer:
                    return new SmartDeviceDimmerObservable(smartDevice as SmartDeviceDimmer);

                case SmartDeviceClass.PIR:
                    return new SmartDevicePIRObservable(smartDevice as SmartDevicePIR);

                default:
                    return new SmartDeviceObservable(smartDevice);
            }
        }

        /// <summary>
        /// Builds the view model for the device's class through the IoC container so its
        /// dependencies are injected; unmatched classes get the base SmartDeviceViewModel.
        /// </summary>
        public static SmartDeviceViewModel GetViewModelFromObservableDevice(SmartDeviceObservable smartDevice)
        {
            SmartDeviceViewModel viewModel;

            switch (smartDevice.Class)
            {
                case SmartDeviceClass.DoorWindow:
                    viewModel = Mvx.IoCProvider.IoCConstruct<SmartDeviceDoorWindowViewModel>();
                    break;

                case SmartDeviceClass.Thermostat:
                    viewModel = Mvx.IoCProvider.IoCConstruct<SmartDeviceThermostatViewModel>();
                    break;

                case SmartDeviceClass.Wallplug:
                    viewModel = Mvx.IoCProvider.IoCConstruct<SmartDeviceWallplugViewModel>();
                    break;

                case SmartDeviceClass.Dimmer:
                    viewModel = Mvx.IoCProvider.IoCConstruct<SmartDeviceDimmerViewModel>();
                    break;

                case SmartDeviceClass.PIR:
                    viewModel = Mvx.IoCProvider.IoCConstruct<SmartDevicePIRViewModel>();
                    break;

                default:
                    viewModel = Mvx.IoCProvider.IoCConstruct<SmartDeviceViewModel>();
                    break;
            }

            // Initialize must run before the view model is handed out, because the container only
            // constructs it.
            viewModel.Initialize(smartDevice);

            return viewModel;
        }

        /// <summary>
        /// Turns the device's current observable state into a Z-Wave action for its node, named by
        /// the smart-home service. Only thermostats, wall plugs, PIRs and dimmers are handled; any
        /// other class, door/window included, throws NotSupportedException.
        /// </summary>
        public static SmartHomeActionObservable GetActionObservable(SmartDeviceObservable smartDevice)
        {
            byte deviceId = (byte)smartDevice.Node;
            int? val;

            TclActionZWave tclAction;
            switch (smartDevice.Class)
            {
                case SmartDeviceClass.Thermostat:
                    {
                        // The action carries the set-point in tenths of a degree: 21.5 becomes
                        // 215.
                        val = (int)Math.Round(((SmartDeviceThermostatObservable)smartDevice).TemperatureSet * 10, 1);
                        tclAction = new ZWaveActionThermostat() { Node = deviceId, Temperature = val };

                        break;
                    }

                case SmartDeviceClass.Wallplug:
                case SmartDeviceClass.PIR:
                    {
                        // Wall plugs and PIRs share the basic on/off state; any non-zero value
                        // switches on.
                        val = ((ISmartDeviceBasic)smartDevice).BasicState;
                        tclAction = new ZWaveActionSwitch() { Node = deviceId, TurnOn = val != 0 };
                        break;
                    }

                case SmartDeviceClass.Dimmer:
                    {
                        val = ((SmartDeviceDimmerObservable)smartDevice).DimmerLevel;
                        // The dimmer level goes out as a percentage and also decides TurnOn, so
                        // level 0 sends off and 40 sends on at 40%.
                        tclAction = new ZWaveActionMultiswitch() { Node = deviceId, LevelPercent = val, TurnOn = val != 0 };
                        break;
                    }

                default:
                    throw new NotSupportedException();
            }

            var action = new SmartHomeActionObservable()
            {
                Name = _smartHomeService.GetActionText(tclAction),
                Action = tclAction,
                SmartDevice = smartDevice
            };

            return action;
        }

        /// <summary>
        /// Builds a trigger for a Z-Wave event on the given device, choosing the detail text by
        /// event name; unknown names return null. Texts are held as delegates, so they are
        /// formatted from the event's values each time they are read, not once here.
        /// </summary>
        public static SmartHomeTriggerObservable GetTriggerObservable(ZwEvent zwEvent, SmartDeviceObservable device, ListItemModel wrapperModel)
        {
            Func<string> detailTextFunc;
            switch (zwEvent.Name)
            {
                case "BATTERY_LEVEL":
                    {
                        var batterEvent = zwEvent as BatteryLevelEvent;
                        // Battery bounds are shown as stored, without scaling.
                        detailTextFunc = () => Resource.SmartTriggerBatteryLevelEventTemplate
                            .Replace("{0}", batterEvent.LowerValue.ToString())
                            .Replace("{1}", batterEvent.UpperValue.ToString());
                        break;
                    }

                case "THERMOSTAT_MODE":
                    {
                        var modeEvent = zwEvent as ThermostatModeEvent;
                        // The raw value is cast to the Mode enum, so the member name appears after
                        // the mode label.
                        detailTextFunc = () => string.Format("{0} - {1}", Resource.Mode, (ThermostatModeEvent.Mode)modeEvent.Value);
                        break;
                    }

                case "TEMPERATURE":
                    {
                        var temperatureEvent = zwEvent as TemperatureEvent;
                        // Temperature bounds are stored in tenths and scaled by 0.1 before
                        // formatting, so 215 is shown as 21.5.
                        detailTextFunc = () => Resource.SmartTriggerTemperatureLevelEventTemplate
                            .Replace("{0}", StaticConverters.AsFloatingPoint(temperatureEvent.LowerValue * 0.1))
                            .Replace("{1}", StaticConverters.AsFloatingPoint(temperatureEvent.UpperValue * 0.1));
                        break;
                    }

                case "SWITCH":
                    {
                        var switchEvent = zwEvent as SwitchEvent;
                        // Zero shows the off text; any other value shows the on text.
                        detailTextFunc = () => switchEvent.Value == 0 ? Resource.Off2 : Resource.On3;
                        break;
                    }

                case "SETPOINT":
                    {
                        var setpointEvent = zwEvent as SetpointEvent;
                        detailTextFunc = () => Resource.SmartTriggerSetpointEventTemplate
                            .Replace("{0}", StaticConverters.AsFloatingPoint(setpointEvent.LowerValue * 0.1))
                            .Replace("{1}", StaticConverters.AsFloatingPoint(setpointEvent.UpperValue * 0.1));
                        break;
                    }

                case "POWER_LEVEL":
                    {
                        var powerEvent = zwEvent as PowerLevelEvent;
                        // Power bounds are scaled by 0.1 and the int cast drops the fraction: 1237
                        // is shown as 123.
                        detailTextFunc = () => Resource.SmartTriggerPowerLevelEventTemplate
                            .Replace("{0}", ((int)(powerEvent.LowerValue * 0.1)).ToString())
                            .Replace("{1}", ((int)(powerEvent.UpperValue * 0.1)).ToString());
                        break;
                    }

                case "MULTISWITCH":
                    {
                        var powerEvent = zwEvent as MultiswitchEvent;

                        // In switch mode the event reads as on/off like SWITCH; otherwise its
                        // level range is shown unscaled.
                        if (powerEvent.SwitchMode)
                        {
                            detailTextFunc = () => powerEvent.Value == 0 ? Resource.Off2 : Resource.On3;
                        }
                        else
                        {
                            detailTextFunc = () => Resource.SmartTriggerMultiswitchEventTemplate
                                .Replace("{0}", powerEvent.LowerValue.ToString())
                                .Replace("{1}", powerEvent.UpperValue.ToString());
                        }

                        break;
                    }

                default:
                    return null;
            }

            // The device name is also read through a delegate, so a renamed device shows its
            // current name.
            var trigger = new SmartHomeTriggerObservable()
            {
                ZwEvent = zwEvent,
                TextFunc = () => device.DisplayNameFull,
                DetailTextFunc = detailTextFunc,
                ListItemModel = new CheckableListItemWrapper(wrapperModel)
                {
                    ChangeStateAction = () =>
                    {
                        // The model's action is looked up when invoked, so one assigned after the
                        // trigger is built is still used; if none is set, nothing happens.
                        wrapperModel.ChangeStateAction?.Invoke();
                    }
                },
                ConnectedDevice = device
            };

            return trigger;
        }
    }
}
