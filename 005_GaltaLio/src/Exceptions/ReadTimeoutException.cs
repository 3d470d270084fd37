/*
 * Exception with no message or data, built through the base constructor.
 */
using System;

namespace GaltaLio.Exceptions
{
	public class ReadTimeoutException : Exception
	{
		public ReadTimeoutException() : base()
		{

		}
	}
}
