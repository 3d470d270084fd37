/*
 * An HTTP request exception for OCS calls that can carry an optional status code. It can also
 * carry the name of an inner exception type when no inner exception object is attached.
 */
using System;
using System.Net;

namespace System.Net.Http
{
    public class OcsResponseException : HttpRequestException
    {
        public HttpStatusCode? StatusCode { get; }
        private string _innerExceptionType;
        /// <summary>
        /// The type name of an attached inner exception takes priority; the stored name, which only
        /// the string-type constructors set, is the fallback.
        /// </summary>
        public string InnerExceptionType { get => InnerException?.GetType()?.Name ?? _innerExceptionType; }

        public OcsResponseException() { }
        public OcsResponseException(string message) : base(message) { }
        public OcsResponseException(string message, Exception inner) : base(message, inner) { }
        public OcsResponseException(string message, HttpStatusCode? statusCode) : base(message)
        {
            StatusCode = statusCode;
        }

        /// <summary>
        /// Chains through the message-and-inner constructor, then records the status code.
        /// </summary>
        public OcsResponseException(string message, Exception inner, HttpStatusCode? statusCode) : this(message, inner)
        {
            StatusCode = statusCode;
        }

        public OcsResponseException(string message, string innerExceptionType) : base(message)
        {
            _innerExceptionType = innerExceptionType;
        }

        public OcsResponseException(string message, string innerExceptionType, HttpStatusCode? statusCode) : this(message, innerExceptionType)
        {
            StatusCode = statusCode;
        }
    }
}
