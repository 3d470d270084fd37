/*
 * Exception with settable expected and actual device types, assigned after construction.
 */
using System;
using GaltaLio.Domain.Device;

namespace GaltaLio.Exceptions
{
    public class WrongDeviceTypeException : Exception
    {
        public DeviceType CorrectType { get; set; }
        public DeviceType WrongType { get; set; }

        public WrongDeviceTypeException()
        {

        }
    }
}
