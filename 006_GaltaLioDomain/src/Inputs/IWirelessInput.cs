/*
 * Extends ICpxInput with the input's wireless device, an LED flag, a frequent-alarm flag and an
 * external wired detector number.
 */
using GaltaLio.Domain.WirelessDevices;
using System;

namespace GaltaLio.Domain.Inputs
{
    public interface IWirelessInput : ICpxInput, IInput, ICloneable
    {
        WirelessDevice WirelessDevice { get; set; }
        bool SignalAlarmWithLED { get; set; }
        bool VeryFrequentAlarms { get; set; }
        int ExternalWiredDetector { get; set; }
    }
}
