using System;

namespace GaltaLio.Exceptions
{
	public class MemoryOverflowException : Exception
	{
	}
}
