/*
 * Identifies menu entries: negative values mark headers and separators, NotSet is 0, and the pages
 * count up from Summary = 1 in declaration order.
 */
namespace BrabeTia.MvvmApp.Models.MenuModels
{
    public enum MenuItemType
    {
        // Verification for category header or separator
        Separator = -2,
        Header = -1,

        NotSet=0,

        // Basic
        Summary = 1,
        /// <summary>
        /// Each member without an explicit value is one more than the one before it, so
        /// ControlPanelSettings is 2 and SiaDc09Protocol is 26; inserting a member shifts every
        /// later number.
        /// </summary>
        ControlPanelSettings,
        Partitions,
        ZonesAndDevices,
        Users,
        SmsSettings,

        // Connection settings
        ConnectionChannels,
        Ethernet,
        WiFi,
        CellularNetwork,

        // Sms
        SmsMode,
        TcpIpMonitoring,
        SmsMonitoring,

        // Expert mode
        EventsModifiers,
        SmartDevices,
        TransmitterSettings,
        Rs232,
        PhoneLine,
        InputsOutputs,
        MonitoringAdvanced,
        Protocol,
        DescriptionOfEvents,
        Global,
        ConnectionChannelRtc,
        ProtocolAndDelays,
        SiaDc09Protocol,

        // Names the callers use for the members above.
        Mark = Header,
        ConnectionChannelEthernet = Ethernet,
        ConnectionChannelWifi = WiFi,
        ConnectionChannelGprs = CellularNetwork,
        /// <summary>
        /// Device and RemoteControllers both equal ZonesAndDevices (4), so all three are one value
        /// and a switch cannot give them separate case labels.
        /// </summary>
        Device = ZonesAndDevices,
        RemoteControllers = ZonesAndDevices,
        Partition = Partitions,
        WiredInput = InputsOutputs,
    }
}
