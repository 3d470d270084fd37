/*
 * Empty marker attribute placed on the concrete wireless device model classes.
 */
using System;

namespace GaltaLio.Domain.WirelessDevices
{
    public class WirelessDeviceAttribute:Attribute
    {
        public WirelessDeviceAttribute()
        {
        }
    }
}
