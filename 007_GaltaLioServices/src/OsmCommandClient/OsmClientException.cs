/*
 * Defines the two exception types of the OSM client; both only pass message and inner exception on
 * to Exception.
 */
using System;
using System.Collections.Generic;

namespace GaltaLio.Services.OsmCommandClient
{
    public class OsmClientException : Exception
    {
        public OsmClientException() : base("") { }

        public OsmClientException(Exception innerException) :
            base("", innerException) { }

        public OsmClientException(string message) : base(message) { }

        public OsmClientException(string message, Exception innerException) :
            base(message, innerException) { }

        /// <summary>
        /// The message is the list joined with single spaces, e.g. ["a", "b"] gives "a b".
        /// </summary>
        public OsmClientException(string message, List<string> messages)
            : base(string.Join(" ", messages))
        {
        }

        public OsmClientException(string message, List<string> messages, Exception innerException)
            : base(string.Join(" ", messages), innerException)
        {
        }
    }

    /// <summary>
    /// Same constructors as OsmClientException, without the list forms.
    /// </summary>
    public class OsmConnectionDataException : Exception
    {
        public OsmConnectionDataException() : base("") { }

        public OsmConnectionDataException(Exception innerException) :
            base("", innerException) { }

        public OsmConnectionDataException(string message) : base(message) { }

        public OsmConnectionDataException(string message, Exception innerException) :
            base(message, innerException) { }
    }
}
