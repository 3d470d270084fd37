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

        // Protocol pages the main view places after the Global tab
        Global,
        ConnectionChannelRtc,
        SiaDc09Protocol,
    }
}
