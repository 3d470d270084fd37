/*
 * Dimmer device that adds basic state, level, time and an output line to the base device.
 * GetXmlSmartDevice copies these fields into an XmlSmartDeviceDimmer. Clone copies them into a new
 * dimmer built from the same serial. Equals extends the base comparison with the four extra
 * fields, and IsDimmerTimeAvailable consults a per-manufacturer table.
 */
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Utils;
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GaltaLio.Domain.SmartDevices
{
	[SmartDeviceAttribute]
	public class SmartDeviceDimmer : SmartDevice, ISmartDeviceOutput, ISmartDeviceBasic, IEquatable<SmartDeviceDimmer>
	{
		public int BasicState { get; set; }
		public int DimmerLevel { get; set; }
		public int DimmerTime { get; set; }
		public override SmartDeviceClass Class { get; set; } = SmartDeviceClass.Dimmer;
		public int LineOut { get; set; }

		/// <summary>
		/// Per-manufacturer flag for dimmer-time support; manufacturers not listed count as
		/// supporting it.
		/// </summary>
		private readonly Dictionary<int, bool> TimeAvailability = new Dictionary<int, bool>()
		{
			[271] = false,
			[328] = true,
			[614] = true
		};

		/// <summary>
		/// Manufacturer 271 gives false, 328 or 614 give true, and any other code, such as 0, falls
		/// through to true.
		/// </summary>
		public bool IsDimmerTimeAvailable
		{
			get
			{
				if (!TimeAvailability.ContainsKey(Manufacturer))
					return true;

				return TimeAvailability[Manufacturer];
			}
		}
		public override string IconResourceName => "Thermostat";
		public override XmlSmartDeviceBase GetXmlSmartDevice()
		{
			// Null AdvancedParameters becomes an empty list, so the XML object always carries a
			// list.
			return new XmlSmartDeviceDimmer
			{
				BasicState = BasicState,
				Class = Class,
				DimmerLevel = DimmerLevel,
				DimmerTime = DimmerTime,
				LineOut = LineOut,
				Manufacturer = Manufacturer,
				Name = Name,
				ProductId = ProductId,
				Rule = Rule,
				SerialNumber = SerialNumber,
				TypeId = TypeId,
				AdvancedParameters = AdvancedParameters ?? new List<uint>()
			};
		}

		public SmartDeviceDimmer()
		{
		}

		public SmartDeviceDimmer(int serial) : base(serial)
		{
		}

		public override object Clone()
		{
			return new SmartDeviceDimmer(SerialNumber)
			{
				Class = Class,
				Manufacturer = Manufacturer,
				Name = Functions.StringClone(Name, false),
				ProductId = ProductId,
				Rule = Rule,
				TypeId = TypeId,
				BasicState = BasicState,
				LineOut = LineOut,
				DimmerLevel = DimmerLevel,
				DimmerTime = DimmerTime,
				AdvancedParameters = CopyOfAdvancedParameters()
			};
		}

		public override bool Equals(object obj)
		{
			return Equals(obj as SmartDeviceDimmer);
		}

		/// <summary>
		/// base.Equals returns false for a null other, so the short-circuit stops before the dimmer
		/// fields are read.
		/// </summary>
		public bool Equals(SmartDeviceDimmer other)
		{
			return base.Equals(other) &&
				   BasicState == other.BasicState &&
				   DimmerLevel == other.DimmerLevel &&
				   DimmerTime == other.DimmerTime &&
				   LineOut == other.LineOut;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
	}
}
