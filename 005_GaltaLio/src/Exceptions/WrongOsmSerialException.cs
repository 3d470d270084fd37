using System;

namespace GaltaLio.Exceptions
{
	public class WrongOsmSerialException : Exception
	{
	}
}
