using System;

namespace GaltaLio.Exceptions
{
	public class WrongOsmCodeException : Exception
	{
	}
}
