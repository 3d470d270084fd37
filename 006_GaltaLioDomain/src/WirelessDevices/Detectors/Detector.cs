/*
 * Base class for detector models; it fixes the device Type to Detector for every subclass.
 */
using System;

namespace GaltaLio.Domain.WirelessDevices.Detectors
{
    public abstract class Detector : WirelessDevice
    {
        /// <inheritdoc />
        public override WirelessDeviceType Type => WirelessDeviceType.Detector;
    }
}
