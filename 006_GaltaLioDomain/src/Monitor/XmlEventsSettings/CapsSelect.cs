/*
 * Numbers capability selectors from 1 to 5, so the default value 0 matches no member.
 */
namespace GaltaLio.Domain.Monitor.XmlEventsSettings
{
    public enum CapsSelect
    {
        InputCount = 1,
        OutputCount = 2,
        PartitionCount = 3,
        RemoteDeviceCaps = 4,
        WirelessOutputCount = 5
    }
}
