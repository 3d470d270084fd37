/*
 * Exception that carries no message or data of its own, created only through the parameterless
 * base constructor.
 */
using System;

namespace GaltaLio.Core.Exceptions
{
	public class LockConfigException : Exception
	{
		public LockConfigException() : base()
		{

		}
	}
}
