/*
 * Exception whose only content is the message handed to the base class.
 */
using System;

namespace GaltaLio.Exceptions
{
	public class SerialPortException : Exception
	{
		public SerialPortException(string message) : base(message)
		{

		}
	}
}
