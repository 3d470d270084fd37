/*
 * Empty marker attribute placed on the concrete smart-device classes.
 */
using System;

namespace GaltaLio.Domain.SmartDevices
{
	public class SmartDeviceAttribute : Attribute
	{
		public SmartDeviceAttribute()
		{
		}
	}
}
