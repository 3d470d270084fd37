/*
 * Exception whose two flags tell a wrong code apart from having no matching firmware. The
 * parameterless constructor clears both, and noMatchingFirmware defaults to false.
 */
using System;

namespace GaltaLio.Exceptions
{
    public class FirmwareUpdateException : Exception
    {
        public bool IsWrongCode { get; set; }
        public bool NoMatchingFirmware { get; set; }

        public FirmwareUpdateException() : this(false, false)
        {

        }

        public FirmwareUpdateException(bool isWrongCode, bool noMatchingFirmware = false)
        {
            this.IsWrongCode = isWrongCode;
            this.NoMatchingFirmware = noMatchingFirmware;
        }
    }
}
