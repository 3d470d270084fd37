/*
 * Exception whose text is returned by ToString and defaults to a resource string.
 */
using System;
using GaltaLio.Resources;

namespace GaltaLio.Exceptions
{
    public class DeviceMemoryException : Exception
    {
        private readonly string _message;

        /// <summary>
        /// A null msg falls back to Resource.DeviceMemorySize. The text is not passed to the base
        /// class, so Message keeps Exception's default.
        /// </summary>
        public DeviceMemoryException(string msg = null)
        {
            _message = msg ?? Resource.DeviceMemorySize;
        }

        public override string ToString()
        {
            return _message;
        }
    }
}
