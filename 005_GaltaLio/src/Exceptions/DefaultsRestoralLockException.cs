/*
 * Exception whose only content is the message passed to the base class.
 */
using System;

namespace GaltaLio.Exceptions
{
	public class DefaultsRestoralLockException : Exception
	{
		public DefaultsRestoralLockException(string message) : base(message)
		{

		}
	}
}
