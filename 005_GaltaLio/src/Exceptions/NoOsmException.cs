using System;

namespace GaltaLio.Exceptions
{
	public class NoOsmException : Exception
	{
	}
}
