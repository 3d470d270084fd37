/*
 * Exception carrying just the message passed to the base constructor.
 */
using System;

namespace GaltaLio.Exceptions
{
    public class UserException : Exception
    {
        public UserException(string message) : base(message)
        {

        }
    }
}
