/*
 * Describes an unsupported CPX control panel variant that fixes the wired, user, keypad and SMS
 * limits, sets wireless inputs, wireless outputs and remote controllers to 0, and uses the CP
 * family and CPX events file. It recognises hardware reporting family 6 with neither an ISM module
 * nor a platform-C based module.
 */
namespace GaltaLio.Domain.Device.CpxDevice.Models
{
    public class Cpx200n : CpxDevice
    {
        public override DeviceType Type => DeviceType.CPX200N;

        public Cpx200n()
        {
            Supported = false;

            // WirelessOutputs is 0, so the inherited WirelessOutputIdToNumber returns 0 for every
            // id: id 0 already meets 0 >= 0. WirelessOutputNumberToId likewise returns 0 for any
            // number.
            Counts = new DeviceCounts
            {
                WirelessInputs = 0,
                WiredInputs = 7,
                WiredOutputs = 3,
                Partitions = 2,
                RemoteControllers = 0,
                WirelessOutputs = 0,
                Users = 9,
                SmsForwards = 2,
                AuthorizedSmsPhoneNumbers = 5,
                SmsCustomMessageLength = 31,
                SmsNotifications = 10,
                SmsMessagesTotal = 32,
                WiredKeypads = 3,
            };
            // Among these CPX models, family 6 with both the ISM and platform-C flags false
            // matches only this one. Cpx200nb differs only by requiring the platform-C module, and
            // Cpx200nw only by requiring ISM.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.CP,
                EventsFileName = "Events_CPX",
                Support = new DeviceSupportedProperties
                {
                    UserOldSnapCommands = true,
                    SmsMode = true,
                    CellularNetwork = true,
                    Battery = true,
                    WiredKeypad = true,
                    EmergencyButtons = true,
                    PartitionArmingModeInsteadInputsInterlockingStates = true,
                    PartitionSoundSignalling = true,
                    PartitionAutoArming = true,
                    UseDuressCode = true,
                },
                UserRecordSizeInNVTable = 20,
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680,
                    Matches = hw =>
                        hw.Family == 6 &&
                        hw.HasISM == false &&
                        hw.HasPlatformCBasedModule == false
                    ,
                    RecvBufferSize = 256,
                },
            };
        }

        /// <summary>
        /// Prints the enum name of Type, CPX200N.
        /// </summary>
        public override string ToString()
        {
            return Type.ToString();
        }
    }
}
