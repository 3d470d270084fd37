/*
 * Exception without a message or data, created through the parameterless base constructor.
 */
using System;

namespace GaltaLio.Exceptions
{
	public class HistoryOverridenException : Exception
	{
		public HistoryOverridenException() : base()
		{
			
		}
	}
}
