/*
 * Exception carrying only a settable serial number, which stays zero until assigned.
 */
using System;

namespace GaltaLio.Exceptions
{
	public class WrongOsmPaswordException : Exception
	{
		public uint SerialNumber { get; set; }

		public WrongOsmPaswordException()
		{

		}
	}
}
