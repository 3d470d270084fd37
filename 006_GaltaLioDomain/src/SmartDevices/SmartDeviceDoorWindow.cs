/*
 * Door/window contact device that adds basic state, alarm state and an input line to the base
 * device. GetXmlSmartDevice maps it to XmlSmartDeviceDoorWindow, replacing null advanced
 * parameters with an empty list. Clone builds a new contact from the same serial with its own
 * parameter list. Equals adds the three contact fields to the base comparison.
 */
using System.Xml.Serialization;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Utils;
using System;
using System.Collections.Generic;

namespace GaltaLio.Domain.SmartDevices
{
	[SmartDeviceAttribute]
	public class SmartDeviceDoorWindow : SmartDevice, ISmartDeviceInput, ISmartDeviceBasic, ISmartDeviceAlarm, IEquatable<SmartDeviceDoorWindow>
	{
		public int BasicState { get; set; }
		public int AlarmState { get; set; }
		public override SmartDeviceClass Class { get; set; } = SmartDeviceClass.DoorWindow;
		public int LineIn { get; set; }
		public override string IconResourceName => "MC_30";
		public override XmlSmartDeviceBase GetXmlSmartDevice()
		{
			// The ?? guard gives the XML form an empty list when the device has no parameters.
			return new XmlSmartDeviceDoorWindow
			{
				AlarmState = AlarmState,
				BasicState = BasicState,
				Class = Class,
				LineIn = LineIn,
				Manufacturer = Manufacturer,
				Name = Name,
				ProductId = ProductId,
				Rule = Rule,
				SerialNumber = SerialNumber,
				TypeId = TypeId,
				AdvancedParameters = AdvancedParameters ?? new List<uint>()
			};
		}

		public SmartDeviceDoorWindow()
		{
		}

		public SmartDeviceDoorWindow(int serial) : base(serial)
		{
		}

		public override object Clone()
		{
			// AdvancedParameters is copied into a new list for the clone.
			return new SmartDeviceDoorWindow(SerialNumber)
			{
				Class = Class,
				Manufacturer = Manufacturer,
				Name = Functions.StringClone(Name, false),
				ProductId = ProductId,
				Rule = Rule,
				TypeId = TypeId,
				BasicState = BasicState,
				AlarmState = AlarmState,
				LineIn = LineIn,
				AdvancedParameters = CopyOfAdvancedParameters()
			};
		}

		public override bool Equals(object obj)
		{
			return Equals(obj as SmartDeviceDoorWindow);
		}

		/// <summary>
		/// A null other fails inside base.Equals before LineIn or the states are read.
		/// </summary>
		public bool Equals(SmartDeviceDoorWindow other)
		{
			return base.Equals(other) &&
				   BasicState == other.BasicState &&
				   AlarmState == other.AlarmState &&
				   LineIn == other.LineIn;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
	}
}
