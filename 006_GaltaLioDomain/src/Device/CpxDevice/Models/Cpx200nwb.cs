/*
 * Describes an unsupported CPX control panel variant whose counts and support flags equal those of
 * Cpx200nw. It recognises family 6 hardware that has both ISM and platform-C based modules,
 * reports model 0, and does not have the 2-partition, 3-output, 14-input layout.
 */
namespace GaltaLio.Domain.Device.CpxDevice.Models
{
    public class Cpx200nwb : CpxDevice
    {
        public override DeviceType Type => DeviceType.CPX200NWB;

        public Cpx200nwb()
        {
            Supported = false;

            // WirelessOutputs is 0, so the wireless output conversions in CpxDevice return 0 for
            // any argument.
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
            // The parenthesised clause fails only when partitions, outputs and inputs are exactly
            // 2, 3 and 14. A board reporting that layout is left to Cpx230nwb, while one reporting
            // 2, 3 and 7 still matches here. Model 0 separates this model from Cpx220nwb, which
            // needs model 1.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.CP,
                EventsFileName = "Events_CPX",
                Support = new DeviceSupportedProperties
                {
                    UserOldSnapCommands = true,
                    SmsMode = true,
                    CellularNetwork = true,
                    WirelessDevice = true,
                    WirelessKeypad = true,
                    RemoteController = true,
                    EmergencyButtons = true,
                    Battery = true,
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
                        hw.HasPlatformCBasedModule == true &&
                        (hw.Partitions != 2 ||
                        hw.Outputs != 3 ||
                        hw.Inputs != 14) &&
                        hw.Model == 0
                    ,
                    RecvBufferSize = 256,
                },
            };
        }

        /// <summary>
        /// Prints the enum name of Type, CPX200NWB.
        /// </summary>
        public override string ToString()
        {
            return Type.ToString();
        }
    }
}
