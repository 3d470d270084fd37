namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    /// <summary>
    /// Indexes of the transmitter Dta parameters (blocks in the pool). 4 (outputs reaction time),
    /// 22 (description of events) and 32 (outputs advanced control) are given in their classes.
    /// </summary>
    public enum TransmitterDtaParams
    {
        EventList = 0,
        EventMessage = 1,
        EventPhone = 2,
        EventStatus = 3,
        EventMonitoring = 5,
        EventAdvancedOutputs = 6,
        SmsDeliveryNotifications = 7,
        SmsAuthorizedNumbers = 8,
        SmsForwardNumbers = 9,
        SmsForwardMessages = 10,
        SmsTestMessage = 11,
        PartitionInputs = 12,
        PartitionOptions = 13,
        PartitionArmingDelayEntry = 14,
        PartitionArmingDelayExit = 15,
        PartitionLogic = 16,
        InputsSensitivity = 17,
        WiredInput3AInterlockingPeriod = 18,
        WiredInput3AInterlockingViolations = 19,
        WiredOutputActivationPhoneNumbers = 20,
        WiredOutputActivePhoneNumbers = 21,
        Rs232TestMessage = 23,
        ActivationOutputByInputAndNetworkAvailable = 24,
        ActivationOutputByInputAndNetworkNotAvailable = 25
    }
}
