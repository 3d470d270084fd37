/*
 * Defines the steps of a connection as static UniversalValue entries, each with a numeric id and a
 * display text from the resources. Two write steps carry empty text because their labels depend on
 * the device. The two helper methods build those labels by joining the resource names of whatever
 * applies to a device after a shared writing prefix.
 */
namespace GaltaLio.Models
{
    using GaltaLio.Domain.Device;
    using GaltaLio.Resources;    
    using GaltaLio.Utils;
    using System.Collections.Generic;

    public class ConnectionStep : UniversalValuesList
    {
        /// <summary>
        /// Ids run from 0 to 22 and no step uses 7; only Connecting, DetectingDevice and
        /// SwappingFirmware pass true as a third argument.
        /// </summary>
        public static UniversalValue Connecting = new UniversalValue(0, Resource.ConnectionStepConnecting, true);
        public static UniversalValue DetectingDevice = new UniversalValue(1, Resource.ConnectionStepDetectingDevice, true);
        public static UniversalValue ReadingConfiguration = new UniversalValue(2, Resource.ConnectionStepReadingConfiguration);
        public static UniversalValue ReadingUsers = new UniversalValue(3, Resource.ConnectionStepReadingUsers);
        public static UniversalValue ReadingDevices = new UniversalValue(4, Resource.ConnectionStepReadingDevices);
        public static UniversalValue WritingConfiguration = new UniversalValue(5, Resource.ConnectionStepWritingConfiguration);
        /// <summary>
        /// The text is empty because GetStepWriteUserRelatedName builds this label per device.
        /// </summary>
        public static UniversalValue WritingUserRelated = new UniversalValue(6, string.Empty);
        /// <summary>
        /// The text is empty for the same reason; GetStepWriteDevicesName supplies it.
        /// </summary>
        public static UniversalValue WritingDevices = new UniversalValue(8, string.Empty);
        public static UniversalValue WritingDateTime = new UniversalValue(9, Resource.ConnectionStepWritingDateTime);
        public static UniversalValue SendingFirmware = new UniversalValue(10, Resource.ConnectionStepSendingFirmware);
        public static UniversalValue SwappingFirmware = new UniversalValue(11, Resource.ConnectionStepSwappingFirmware, true);
        public static UniversalValue ReadingEventHistory = new UniversalValue(12, Resource.ConnectionStepReadingEventHistory);
        public static UniversalValue ReadingDeviceInfo = new UniversalValue(13, Resource.ConnectionStepReadingDeviceInfo);
        public static UniversalValue ReadingSmartDevice = new UniversalValue(14, Resource.ReadingSmartDeviceParameters);
        public static UniversalValue WritingSmartDevice = new UniversalValue(15, Resource.WritingSmartDeviceParameters);
        public static UniversalValue SwitchingPanelMode = new UniversalValue(16, Resource.SwitchControlPanelMode);
        public static UniversalValue RemovingDevices = new UniversalValue(17, Resource.RemoveDevices);
        public static UniversalValue WritingSmartHomeConfiguration = new UniversalValue(18, Resource.WritingSmartHomeConfiguration);
        public static UniversalValue ReadingSmartHomeConfiguration = new UniversalValue(19, Resource.ReadingSmartHomeConfiguration);
        public static UniversalValue SynchronizingData = new UniversalValue(20, Resource.ConnectionStepSynchronizingData);
        public static UniversalValue WritingSmartHomeScene = new UniversalValue(21, Resource.WritingSmartHomeScene);
        public static UniversalValue RunningSmartHomeScene = new UniversalValue(22, Resource.RunningSmartHomeScene);

        /// <summary>
        /// Lists each kind whose count is above zero, in the fixed order users, remotes, tags. For
        /// example, 2 users, 0 remotes and 1 tag give the prefix, a space, then the users and tags
        /// names joined by a comma and a space. When every count is zero the result is the prefix
        /// with a trailing space.
        /// </summary>
        public static string GetStepWriteUserRelatedName(IDevice device)
        {
            var members = new List<string>();

            if (device.Counts.Users > 0)
                members.Add(Resource.ConnectionStepItem_Users);
            if (device.Counts.RemoteControllers > 0)
                members.Add(Resource.ConnectionStepItem_Remotes);
            if (device.Counts.SmartTags > 0)
                members.Add(Resource.ConnectionStepItem_AvaKeys);

            return Resource.ConnectionStepWriting + " " + string.Join(", ", members.ToArray());
        }

        /// <summary>
        /// Unlike the user-related label, this one is chosen by the support flags rather than by
        /// counts, so a kind is listed even when none is stored. The order is detectors, sirens,
        /// keypads.
        /// </summary>
        public static string GetStepWriteDevicesName(IDevice device)
        {
            var members = new List<string>();

            if (device.Properties.Support.WirelessDevice)
                members.Add(Resource.ConnectionStepItem_Detectors);
            if (device.Properties.Support.WirelessSiren)
                members.Add(Resource.ConnectionStepItem_Sirens);
            if (device.Properties.Support.WirelessKeypad)
                members.Add(Resource.ConnectionStepItem_Keypads);

            return Resource.ConnectionStepWriting + " " + string.Join(", ", members.ToArray());
        }
    }
}
