namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
    /// <summary>
    /// Kinds of status package. Unknown is 0, so an unset value reads as Unknown.
    /// </summary>
    public enum MultiStatusPackageType
    {
        Unknown,

        /// <summary>
        /// Alarms
        /// </summary>
        Alarms,

        /// <summary>
        /// Lock
        /// </summary>
        Lock,

        /// <summary>
        /// Tamper
        /// </summary>
        Tamper,

        /// <summary>
        /// Timeouts
        /// </summary>
        Timeouts,

        /// <summary>
        /// OutputsAlarms
        /// </summary>
        OutputsAlarms,

        /// <summary>
        /// PartitionsState
        /// </summary>
        PartitionsState,

        /// <summary>
        /// BatteryVoltage
        /// </summary>
        BatteryVoltage,

        /// <summary>
        /// ACVoltage
        /// </summary>
        ACVoltage,

        /// <summary>
        /// PSTNVoltage
        /// </summary>
        PSTNVoltage,

        /// <summary>
        /// PSTNThreshold
        /// </summary>
        PSTNThreshold,

        /// <summary>
        /// Failures
        /// </summary>
        Failures,

        /// <summary>
        /// Wireless
        /// </summary>
        Wireless,

        /// <summary>
        /// Wireless sinnal strength
        /// </summary>
        WirelessSignalStrength,

        /// <summary>
        /// Mobile tech
        /// </summary>
        MobileTech,

        /// <summary>
        /// ServerConn
        /// </summary>
        ServerConn,

        /// <summary>
        /// Values from here on are implicit, continuing after ServerConn.
        /// </summary>
        PartitionStatus,

        Service,
        
        Malfunction,
        
        ZoneStatus,

        UsedPartitions,

        UsedOutputs,

        UsedLines,

        ChannelsState
    }
}
