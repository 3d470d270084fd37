/*
 * None = 0 has no Description. The other two protocols each carry their own name as Description
 * text.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Device
{
    public enum MonitoringStationProtocolType
    {
        None = 0,
        [Description("ValnotecOsm")]
        ValnotecOsm = 1,
        [Description("SiaIpDc09")]
        SiaIpDc09 = 2,
    }
}
