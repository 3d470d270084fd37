namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    /// <summary>
    /// Indexes of the transmitter word parameters.
    /// </summary>
    public enum TransmitterParams
    {
        GenerateDialtone = 0,
        DcSleepTreshold = 1,
        BatterySleepTreshold = 2,
        SmartconnectConfig = 3,
        SmartconnectCpModel = 4
    }
}
