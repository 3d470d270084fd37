/*
 * Exception with a settable serial number and device type, both at their defaults until assigned.
 */
using System;
using GaltaLio.Domain.Device;

namespace GaltaLio.Exceptions
{
	public class WrongCodeException : Exception
	{
		public uint SerialNumber { get; set; }
		public DeviceType DeviceType { get; set; }

		public WrongCodeException()
		{

		}
	}
}
