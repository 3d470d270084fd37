using System;

namespace GaltaLio.Exceptions
{
	public class SignalException : Exception
	{
	}
}
