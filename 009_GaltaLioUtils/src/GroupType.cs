using System.ComponentModel;

namespace GaltaLio.Utils
{
    /// <summary>
    /// Groups of the zones and devices list. The values are the group ids the lists sort by
    /// (callers also set the same numbers directly); the descriptions are resource keys.
    /// </summary>
    public enum GroupType
    {
        [Description("DevicesWithZones")]
        DevicesWithZones = 0,
        [Description("WiredInputs")]
        WiredInput = 1,
        [Description("WiredOutputs")]
        WiredOutput = 2,
        [Description("Outputs")]
        Output = 3,
        [Description("SmartTagMarkers")]
        SmartTag = 4,
        [Description("RemoteControllers")]
        Remote = 5,
        [Description("InputsOutputs")]
        InputOutput = 6
    }
}
