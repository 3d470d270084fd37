/*
 * Partition arming states: Disarmed is 0x00, and the three armed modes each take one bit, 0x01,
 * 0x02 and 0x04.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Partitions
{
    public enum PartitionState
    {
        [Description("PartitionDisarmed")]
        Disarmed = 0x00,
        [Description("PartitionStayDay")]
        StayDay = 0x01,
        [Description("PartitionArmAway")]
        ArmAway = 0x02,
        [Description("PartitionSleepNight")]
        SleepNight = 0x04
    }
}
