/*
 * Describes an unsupported CPX control panel variant with the wired and SMS limits of Cpx200n plus
 * 9 wireless inputs and 9 remote controllers. It enables the wireless device, wireless keypad and
 * remote controller support flags, and recognises family 6 hardware that has an ISM module but no
 * platform-C based module.
 */
namespace GaltaLio.Domain.Device.CpxDevice.Models
{
    public class Cpx200nw : CpxDevice
    {
        public override DeviceType Type => DeviceType.CPX200NW;

        public Cpx200nw()
        {
            Supported = false;

            // WirelessOutputs is 0 even though wireless devices are supported, so the inherited
            // output conversions map every wireless id and every number to 0.
            Counts = new DeviceCounts
            {
                WirelessInputs = 9,
                WiredInputs = 7,
                WiredOutputs = 3,
                Partitions = 2,
                RemoteControllers = 9,
                WirelessOutputs = 0,
                Users = 9,
                SmsForwards = 2,
                AuthorizedSmsPhoneNumbers = 5,
                SmsCustomMessageLength = 31,
                SmsNotifications = 10,
                SmsMessagesTotal = 32,
                WiredKeypads = 3,
            };
            // Unlike the supported models, no BlankFileName or LogoImageName is set here. The
            // hardware test differs from Cpx200nwb and Cpx220nwb, which require the platform-C
            // module as well.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.CP,
                EventsFileName = "Events_CPX",
                Support = new DeviceSupportedProperties
                {
                    UserOldSnapCommands = true,
                    SmsMode = true,
                    CellularNetwork = true,
                    RemoteController = true,
                    WirelessKeypad = true,
                    Battery = true,
                    WirelessDevice = true,
                    EmergencyButtons = true,
                    WiredKeypad = true,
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
                        hw.HasISM == true &&
                        hw.HasPlatformCBasedModule == false
                    ,
                    RecvBufferSize = 256,
                },
            };
        }

        /// <summary>
        /// Prints the enum name of Type, CPX200NW.
        /// </summary>
        public override string ToString()
        {
            return Type.ToString();
        }
    }
}
