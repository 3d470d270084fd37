/*
 * Stores per-device capacity counts and derives totals from them. The values are plain ints with
 * no bounds checks, so a derived count goes negative when a part exceeds its total.
 */
namespace GaltaLio.Domain.Device {
  public class DeviceCounts {
    public int WiredInputs { get; set; }
    public int WirelessKeypads { get; set; }
    public int WiredOutputs { get; set; }
    public int Partitions { get; set; }
    public int Users { get; set; }
    public int SmsForwards { get; set; }
    public int SmsNotifications { get; set; }
    public int SmsMessagesTotal { get; set; }
    public int AuthorizedSmsPhoneNumbers { get; set; }
    public int SmartDevices { get; set; }
    public int WirelessInputs { get; set; }
    public int WirelessInputsDetectorsPircam { get; set; }
    public int WirelessOutputs { get; set; }
    public int RemoteControllers { get; set; }
    public int SmartTags { get; set; }
    /// <summary>
    /// Adds wired and wireless counts: 8 wired plus 32 wireless inputs give 40 zones.
    /// </summary>
    public int Zones => WiredInputs + WirelessInputs;
    public int Outputs => WiredOutputs + WirelessOutputs;
    public int WiredKeypads { get; set; }
    public int ExternalInputs { get; set; }
    public int SmsCustomMessageLength { get; set; }
    public int SmsStatusMessagesTotal { get; set; }
    /// <summary>
    /// Starts at 1, while every other stored count starts at 0.
    /// </summary>
    public int WiredOutputPhoneNumbers { get; set; } = 1;
    public int Rules { get; set; }
    public int SmartHomeSectors { get; set; }
    public int SmartHomeTestSectors { get; set; }
    public int SmartHomeAvailableSectors => SmartHomeSectors - SmartHomeTestSectors;
    public int SmartHomeTriggersPerModel { get; set; }
    public int SmartHomeActionsPerModel { get; set; }
    public int ConnectionChannelCustomProfiles { get; set; }
    public int BidirectionalInputsOutputs { get; set; }
    /// <summary>
    /// Bidirectional lines are taken from both sides: with 8 wired inputs, 4 wired outputs and 2
    /// bidirectional, static inputs are 6, static outputs are 2, and the total is 8.
    /// </summary>
    public int StaticWiredInputs => WiredInputs - BidirectionalInputsOutputs;
    public int StaticWiredOutputs => WiredOutputs - BidirectionalInputsOutputs;
    public int StaticWiredInOutTotal => StaticWiredInputs + StaticWiredOutputs;
  }
}
