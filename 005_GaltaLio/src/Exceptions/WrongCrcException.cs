/*
 * Exception with no message or payload, created through the base constructor.
 */
using System;

namespace GaltaLio.Exceptions
{
	public class WrongCrcException : Exception
	{
		public WrongCrcException() : base()
		{

		}
	}
}
