namespace GaltaLio.Domain.MemoryMap.Params
{
    /// <summary>
    /// Parameter groups. Values are implicit from 0.
    /// </summary>
    public enum ParamGroup
    {
        Settings,
        Users,
        DevicesWithZone,

        // The names other parts use for the members above.
        Config = Settings,
        Cpx_SystemConfiguration = Settings,
        Par_Notspecified = Settings,
        User = Users,
        Cpx_Users = Users,
        Devices = DevicesWithZone,
        Cpx_Detectors = DevicesWithZone,
        Par_WPD = DevicesWithZone
    }
}
