/*
 * Base class for keypad models. It fixes Type to Keypad, and SupportMultiPartitions is true only
 * for Kp4wKeypad or a class derived from it.
 */
using System;

namespace GaltaLio.Domain.WirelessDevices.Keypads
{
    public abstract class Keypad : WirelessDevice
    {
        /// <inheritdoc />
        public override WirelessDeviceType Type => WirelessDeviceType.Keypad;

        public bool SupportMultiPartitions => this is Models.Kp4wKeypad;
    }
}
