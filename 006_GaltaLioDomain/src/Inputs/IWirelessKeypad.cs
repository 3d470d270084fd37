/*
 * Exposes, read-only, a keypad's wireless device and whether the keypad supports multiple
 * partitions.
 */
using System;
using GaltaLio.Domain.WirelessDevices;

namespace GaltaLio.Domain.Inputs
{
    public interface IWirelessKeypad : ICloneable
    {
        bool SupportMultiPartitions { get; }

        WirelessDevice WirelessDevice { get; }
    }
}
