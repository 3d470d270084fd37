namespace GaltaLio.Domain.MonitoringEvent
{
    /// <summary>
    /// Values are explicit and not contiguous: 51 is unassigned and Unknown is 255, so code must
    /// not assume every number in range maps to a member.
    /// </summary>
    public enum MonitoringEventType
    {
        InputArm = 0,
        InputDisarm = 1,
        /// <summary>
        /// PartitionArmOld at 2 coexists with PartitionArm at 48; both numbers stay so either form
        /// can be decoded.
        /// </summary>
        PartitionArmOld = 2,
        PartitionDisarm = 3,
        OutputOn = 4,
        OutputOff = 5,
        Failure = 6,
        FailureEnd = 7,
        ServiceBegin = 8,
        ServiceEnd = 9,
        TimerTimeout = 10,
        TimerUpdate = 11,
        InputLock = 12,
        EndOfInputLock = 13,
        FacilityLock = 14,
        FacilityUnlock = 15,
        BearerLost = 16,
        BearerRestore = 17,
        Notification = 18,
        Rfid125KReadout = 19,
        StateBegin = 20,
        StateEnd = 21,
        EcTimerTimeout = 22,
        EcTimerUpdate = 23,
        AccessCode = 24,
        DialerData = 25,
        ZoneTamper = 26,
        ZoneTamperRestore = 27,
        OutputFailure = 28,
        OutputRestore = 29,
        PowerOutFailure = 30,
        PowerOutRestore = 31,
        KeypadCommunicationLost = 32,
        KeypadCommunicationRestore = 33,
        KeypadTamper = 34,
        KeypadTamperRestore = 35,
        KeypadPowerFailure = 36,
        KeypadPowerRestore = 37,
        KeyswitchAlarm = 38,
        KeypadAlarm = 39,
        InputLost = 40,
        InputRestore = 41,
        InputPowerFailure = 42,
        InputPowerRestore = 43,
        TimeToService = 44,
        InputServiceEnd = 45,
        MalfunctionOfZone = 46,
        MalfunctionEndInZone = 47,
        PartitionArm = 48,
        PartitionArmStay = 49,
        PartitionArmNight = 50,
        SirenLowBatteryBegin = 52,
        SirenLowBatteryRestore = 53,
        Unknown = 255
    }
}
