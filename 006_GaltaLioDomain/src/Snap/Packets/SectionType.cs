/*
 * Section type codes for SNAP packets. Single fields run from Active (0x01) to Z_WAVE_Serial
 * (0x2D), and group headers are followed by their sub-fields: OutputData 0x12 by 0x13–0x16,
 * InputData 0x17 by 0x18–0x1D, and Z_Wave_Data 0x1E by 0x1F–0x2A. Unknown is 0 and EndOfData 0xFF.
 * The diagnostic members continue the sequence at 0x2E–0x30, and Ninetyone is an alias.
 */
namespace GaltaLio.Domain.Snap.Packets
{
    public enum SectionType
    {
        /// <summary>
        /// Unknown is 0, so it is the value of an unassigned SectionType field.
        /// </summary>
        Unknown = 0,

        Active = 0x01,
        Inactive = 0x02,
        SerialNumber = 0x03,
        Name = 0x04,
        Number = 0x05,
        LineIn = 0x06,
        LineOut = 0x07,
        SyncNumber = 0x08,
        RadioNumber = 0x09,
        UserNumber = 0x0A,
        Partitions = 0x0B,
        RemoteFunction = 0x0C,
        SignalLED = 0x0D,
        VeryFrequentAlarms = 0x0E,
        RemoteFunctionsMasked = 0x0F,
        NameOutputWireless = 0x10,
        NameOutputWired = 0x11,
        OutputData = 0x12,
        OutputData_Duration = 0x13,
        OutputData_Options = 0x14,
        OutputData_Type = 0x15,
        OutputData_EmergencyButtons = 0x16,
        InputData = 0x17,
        InputData_Delay = 0x18,
        /// <summary>
        /// 0x019 is the hex number 0x19 (25); the leading zero changes nothing.
        /// </summary>
        InputData_Sensitivity = 0x019,
        InputData_Options = 0x1A,
        InputData_Mode = 0x1B,
        InputData_ResponseType = 0x1C,
        InputData_InterlockingDisruptions = 0x1D,
        Z_Wave_Data = 0x1E,
        Z_Wave_Data_Type = 0x1F,
        Z_Wave_Data_Id = 0x20,
        Z_Wave_Data_Manufacturer = 0x21,
        Z_Wave_Data_Rule = 0x22,
        Z_WAVE_Class = 0x23,
        Z_WAVE_BasicState = 0x24,
        Z_WAVE_DimmerLevel = 0x25,
        Z_WAVE_AlarmState = 0x26,
        Z_WAVE_TemperatureCurrent = 0x27,
        Z_WAVE_TemperatureSet = 0x28,
        Z_WAVE_AdvancedParameter = 0x29,
        Z_WAVE_PowerLevel = 0x2A,
        InputWired_Serial = 0x2B,
        OutputWired_Serial = 0x2C,
        Z_WAVE_Serial = 0x2D,

        /// <summary>
        /// EndOfData sits at 0xFF, apart from the 0x01–0x30 run, so new types can still be added
        /// below it.
        /// </summary>
        EndOfData = 0xFF,

        // Sections the services add themselves; Ninetyone is the smart device's serial section ("N"),
        // which a device line starts with and SmartDeviceService reads and writes under that name.
        atcABaseDiagnostic = 0x2E,
        atcCBaseDiagnostic = 0x2F,
        atcHBaseDiagnostic = 0x30,
        /// <summary>
        /// Ninetyone has the same value as SerialNumber (0x03). Parsing either name gives 3, and
        /// which name ToString returns for 3 is not defined by .NET.
        /// </summary>
        Ninetyone = SerialNumber
    }
}
