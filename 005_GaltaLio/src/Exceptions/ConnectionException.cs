/*
 * Exception without a message or payload, built through the parameterless base constructor.
 */
using System;

namespace GaltaLio.Exceptions
{
	public class ConnectionException : Exception
	{
		public ConnectionException() : base()
		{

		}
	}
}
