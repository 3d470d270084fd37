/*
 * Exception that holds only the message given to the base class.
 */
using System;

namespace GaltaLio.Exceptions
{
    public class WirelessDeviceDetectionException : Exception
    {
        public WirelessDeviceDetectionException(string message) : base(message)
        {

        }
    }
}
