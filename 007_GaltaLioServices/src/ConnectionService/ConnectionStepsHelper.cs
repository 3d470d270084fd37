using GaltaLio.Domain.Device;
using GaltaLio.Models;
using GaltaLio.Utils;
using System;

namespace GaltaLio.Services.ConnectionService
{
    public static class ConnectionStepsHelper
    {
        public static ConnectionSteps GetConnectionSteps(ConnectionChannel channel, ConnectionTaskType taskType, IDevice device)
        {
            var steps = new ConnectionSteps();

            // A false static condition always drops the step. The dynamic condition is kept on the
            // item, but without a device the step is added unfiltered.
            void AddStep(UniversalValue step, bool conditionStatic, Func<IDevice, bool> conditionDynamic)
            {
                var item = new ConnectionStepItem(step);
                if (conditionStatic)
                {
                    bool visible = true;
                    if (conditionDynamic != null)
                    {
                        item.Visible = conditionDynamic;
                        if (device != null)
                            visible = conditionDynamic(device);
                    }
                    if (visible)
                        steps.Add(item);
                }
            }

            switch (taskType)
            {
                case ConnectionTaskType.ReadConfig:
                    AddStep(ConnectionStep.Connecting, true, null);
                    AddStep(ConnectionStep.ReadingConfiguration, true, null);
                    // Only this task filters by device support, so its steps depend on the device
                    // passed in.
                    AddStep(ConnectionStep.ReadingDevices, true, d => d.Properties.Support.AnyWirelessDevices);
                    AddStep(ConnectionStep.ReadingUsers, true, d => d.Properties.Support.Users);
                    AddStep(ConnectionStep.ReadingSmartHomeConfiguration, channel == ConnectionChannel.Snap, d => d.Properties.Support.SmartHomeConfiguration);
                    break;
                
                case ConnectionTaskType.WriteConfig:
                    AddStep(ConnectionStep.Connecting, true, null);
                    AddStep(ConnectionStep.WritingDateTime, channel == ConnectionChannel.Snap, null);
                    AddStep(ConnectionStep.ReadingConfiguration, true, null);
                    // The device is dereferenced here and in the label, so a null device throws
                    // for uploads.
                    AddStep(ConnectionStep.WritingDevices.LabelWith(ConnectionStep.GetStepWriteDevicesName(device)), device.Properties.Support.AnyWirelessDevices, null);
                    AddStep(ConnectionStep.WritingUserRelated.LabelWith(ConnectionStep.GetStepWriteUserRelatedName(device)), (channel == ConnectionChannel.Snap) && device.Properties.Support.Users, null);
                    AddStep(ConnectionStep.WritingSmartHomeConfiguration, channel == ConnectionChannel.Snap, null);
                    AddStep(ConnectionStep.WritingConfiguration, true, null);
                    break;

                case ConnectionTaskType.UpdateFirmware:
                    AddStep(ConnectionStep.Connecting, true, null);
                    AddStep(ConnectionStep.SendingFirmware, true, null);
                    AddStep(ConnectionStep.SwappingFirmware, channel == ConnectionChannel.Snap, null);
                    break;

                case ConnectionTaskType.EventHistory:
                    AddStep(ConnectionStep.Connecting, true, null);
                    AddStep(ConnectionStep.ReadingEventHistory, true, null);
                    break;

                case ConnectionTaskType.DetectDevice:
                    // Over OSM this task and RestoreDefault get no steps at all.
                    AddStep(ConnectionStep.Connecting, channel == ConnectionChannel.Snap, null);
                    AddStep(ConnectionStep.DetectingDevice, channel == ConnectionChannel.Snap, null);
                    break;

                case ConnectionTaskType.RestoreDefault:
                    AddStep(ConnectionStep.Connecting, channel == ConnectionChannel.Snap, null);
                    AddStep(ConnectionStep.WritingConfiguration, channel == ConnectionChannel.Snap, null);
                    break;

                case ConnectionTaskType.ReadSingleSmart:
                    AddStep(ConnectionStep.Connecting, true, null);
                    AddStep(ConnectionStep.ReadingSmartDevice, true, null);
                    break;

                case ConnectionTaskType.WriteSingleSmart:
                    AddStep(ConnectionStep.Connecting, true, null);
                    AddStep(ConnectionStep.WritingSmartDevice, true, null);
                    break;

                case ConnectionTaskType.RunSmartDeviceScene:
                    AddStep(ConnectionStep.Connecting, true, null);
                    AddStep(ConnectionStep.WritingSmartHomeScene, true, null);
                    AddStep(ConnectionStep.RunningSmartHomeScene, true, null);
                    break;
                
                case ConnectionTaskType.PairUnpairSmart:
                    AddStep(ConnectionStep.Connecting, true, null);
                    AddStep(ConnectionStep.SwitchingPanelMode, true, null);
                    // Detection follows the mode switch, so the device is identified again in its
                    // new mode.
                    AddStep(ConnectionStep.DetectingDevice, true, null);
                    AddStep(ConnectionStep.SynchronizingData, true, null);
                    break;
                
                case ConnectionTaskType.RemoveDevices:
                    AddStep(ConnectionStep.Connecting, true, null);
                    AddStep(ConnectionStep.RemovingDevices, true, null);
                    break;

                case ConnectionTaskType.RefreshSmart:
                    AddStep(ConnectionStep.Connecting, true, null);
                    AddStep(ConnectionStep.ReadingDevices, true, null);
                    break;

                default:
                    break;
            }

            return steps;
        }

        public enum ConnectionChannel
        {
            Snap,
            OSM,
        }
    }
}
