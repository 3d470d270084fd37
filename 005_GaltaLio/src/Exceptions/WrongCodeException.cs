using System;

namespace GaltaLio.Exceptions
{
	public class WrongCodeException : Exception
	{
		public uint SerialNumber { get; set; }

		public WrongCodeException()
		{

		}
	}
}
