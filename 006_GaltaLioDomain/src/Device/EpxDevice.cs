/*
 * Declares the Epx transmitter group and the Epx400 model. Its constructor fills counts, feature
 * flags, file names and a hardware predicate, with one object initializer per part.
 */
using System;
using GaltaLio.Tcl;

namespace GaltaLio.Domain.Device
{
    /// <summary>
    /// Adds no members to TransmitterDevice and only groups models; Lx400xC also derives from it.
    /// </summary>
    public abstract class EpxDevice : TransmitterDevice
    {
    }

    public class Epx400 : EpxDevice
    {
        public override DeviceType Type => DeviceType.EPX400;

        public Epx400()
        {
            Supported = true;
            // Nine wired inputs and three outputs here agree with the Inputs == 9 and Outputs == 3
            // checks in the hardware predicate below.
            Counts = new DeviceCounts
                     {
                         WiredInputs = 9,
                         WiredOutputs = 3,
                         Partitions = 2,
                         SmsForwards = 5,
                         SmsMessagesTotal = 2000,
                         SmsCustomMessageLength = 160,
                         SmsStatusMessagesTotal = 160,
                         SmsNotifications = 5,
                         AuthorizedSmsPhoneNumbers = 5
                     };

            // Matches accepts hardware only if Family is 3 and the dialer (module bit 0x10) and
            // platform C module (soft bit 0x8000) are present. Downloading (0x200) and
            // battery-supervisor disable (0x40000) must both be clear, the modem code must not be
            // Unknown, and there must be 3 outputs and 9 inputs. Support sets neither TamperInput
            // nor BidirectionalIO, so name formatting uses plain IN and OUT labels.
            Properties = new DeviceProperties
            {
                FamilyType = FamilyType.LX,
                BlankFileName = "blank_epx400",
                EventsFileName = "Events_LX",
                LogoImageName = "DualPowerT",
                Support = new DeviceSupportedProperties
                {
                    // cell network
                    CellularNetwork = true,
                    SmsMode = true,
                    Ethernet = true,
                    ChannelPriorities = true,
                    Locks = new[]
                            {
                                LockType.DefaultsRestoral,
                                LockType.CommunicationParameters,
                                LockType.EmbeddedWWWServer,
                            },
                    ExternalPhoneLine = true,
                    DNS = true,
                    Battery = true,
                    UserCode = true,
                    ExtendedEthernetValues = true,
                    PSTN = true,
                    SleepWhenBatteryVoltageLessThan = true,
                    AC = true,
                },
                Hardware = new DeviceHardware
                {
                    MemorySize = 7680,
                    Matches = hw => hw.Family == 3
                                    && hw.HasDialer
                                    && hw.HasPlatformCBasedModule
                                    && !hw.DownloadingEnabled
                                    && !hw.BatterySupervisorDisable
                                    && hw.Modem != DeviceModem.Unknown
                                    && hw.Outputs == 3
                                    && hw.Inputs == 9,
                    RecvBufferSize = 256,
                    BuiltInModules = new DeviceModule[0]
                }
            };
        }
    }
}
