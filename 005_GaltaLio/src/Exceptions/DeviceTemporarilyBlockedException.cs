/*
 * Exception with a settable serial number and device type, which are assigned after construction
 * because the constructor takes no arguments.
 */
using System;
using GaltaLio.Domain.Device;

namespace GaltaLio.Exceptions
{
	public class DeviceTemporarilyBlockedException : Exception
	{
		public uint SerialNumber { get; set; }
		public DeviceType DeviceType { get; set; }

		public DeviceTemporarilyBlockedException()
		{
			
		}
	}
}
