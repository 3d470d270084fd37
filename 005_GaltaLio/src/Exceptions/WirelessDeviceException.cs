/*
 * Exception with a message, an optional inner exception and a one-character error code.
 */
using System;

namespace GaltaLio.Exceptions
{
    public class WirelessDeviceException : Exception
    {
        /// <summary>
        /// Set only by the constructors, and '\0' when no code is given, so callers can compare
        /// against '\0' to see whether the error came with a code.
        /// </summary>
        public char ErrorCode { get; }

        public WirelessDeviceException(string message)
            : base(message)
        {
            ErrorCode = '\0';
        }

        public WirelessDeviceException(string message, char errorCode)
            : base(message)
        {
            ErrorCode = errorCode;
        }

        public WirelessDeviceException(string message, Exception innerException)
            : base(message, innerException)
        {
            ErrorCode = '\0';
        }

        public WirelessDeviceException(string message, Exception innerException, char errorCode)
            : base(message, innerException)
        {
            ErrorCode = errorCode;
        }
    }
}
