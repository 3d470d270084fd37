// Stand-in for MvvmCross.Exceptions (MvxException, MvxIoCResolveException, ToLongString).
using System;
using System.Text;

namespace MvvmCross.Exceptions
{
    public class MvxException : Exception
    {
        public MvxException(string message) : base(message) { }
        public MvxException(string message, Exception innerException) : base(message, innerException) { }
    }

    public class MvxIoCResolveException : MvxException
    {
        public MvxIoCResolveException(string message) : base(message) { }
    }

    public static class MvxExceptionExtensions
    {
        /// <summary>Type, message and stack trace of the exception and of each inner exception.</summary>
        public static string ToLongString(this Exception exception)
        {
            var text = new StringBuilder();
            for (var e = exception; e != null; e = e.InnerException)
            {
                if (e != exception)
                    text.AppendLine("---- inner exception ----");
                text.AppendLine($"{e.GetType().FullName}: {e.Message}").AppendLine(e.StackTrace);
            }
            return text.ToString();
        }
    }
}
