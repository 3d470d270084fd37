/*
 * Exception carrying a message and, through the second constructor, the exception that caused it.
 */
using System;

namespace GaltaLio.Exceptions
{
    public class DeviceDatabaseException : Exception
    {
        public DeviceDatabaseException(string message) : base(message)
        {

        }

        public DeviceDatabaseException(string message, Exception innerException) : base(message, innerException)
        {

        }
    }
}
