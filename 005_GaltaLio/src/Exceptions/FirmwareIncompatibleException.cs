/*
 * Exception without a message or payload, built through the base constructor.
 */
using System;

namespace GaltaLio.Exceptions
{
    public class FirmwareIncompatibleException : Exception
    {
        public FirmwareIncompatibleException() : base()
        {

        }
    }
}
