using System;

namespace GaltaLio.Exceptions
{
	public class DeviceTemporarilyBlockedException : Exception
	{
		public uint SerialNumber { get; set; }

		public DeviceTemporarilyBlockedException()
		{
			
		}
	}
}
