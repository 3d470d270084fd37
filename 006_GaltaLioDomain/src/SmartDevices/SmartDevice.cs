/*
 * Models a smart device identified by a serial number, from which the serial constructor derives
 * Node by subtracting 10000. Subclasses fix Class and override the icon name, the XML conversion
 * and Clone. Equals compares the descriptive fields and Node, but not SerialNumber or
 * AdvancedParameters. Clone builds a fresh object through the serial constructor, so Node is
 * recomputed rather than copied.
 */
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Utils;
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GaltaLio.Domain.SmartDevices
{
	public class SmartDevice : ISmartDevice, ICloneable
	{
		/// <summary>
		/// Subtracted from a serial to get Node, so the lowest serial 10000 maps to node 0 and
		/// 99999 maps to node 89999.
		/// </summary>
		public const int SNAPL_ID_OFFSET = 10000;

		public static int SerialNumberMin => SNAPL_ID_OFFSET;
		public static int SerialNumberMax => 99999;

		/// <summary>
		/// ID of device from [0x2710(10,000) to 0x1869F(99,999)]
		/// </summary>
		public int SerialNumber { get; private set; }

		public int ProductId { get; set; }

		public string Name { get; set; }

		public int TypeId { get; set; }

		public int Manufacturer { get; set; }

		/// <summary>
		/// Node value
		/// </summary>
		public int Node { get; private set; }

		public int Rule { get; set; }

		public List<uint> AdvancedParameters { get; set; }

		/// <summary>
		/// Returns null here; the device subclasses override it to build their own XML form.
		/// </summary>
		public virtual XmlSmartDeviceBase GetXmlSmartDevice()
		{
			return null;
		}

		/// <summary>
		/// Formats manufacturer and type as four hex digits and node as five decimals: Manufacturer
		/// 271, TypeId 2 and serial 10005 give "010F-0002-00005".
		/// </summary>
		public string DisplayName => string.Format(
			"{0:X4}-{1:X4}-{2:D5}",
			Manufacturer,
			TypeId,
			Node);

		public virtual string IconResourceName => "NoneImage";

		/// <summary>
		/// Builds a new SmartDeviceKnownDevice on every read, so a caller holds a snapshot that
		/// later changes to Class, Manufacturer or TypeId don't reach.
		/// </summary>
		public SmartDeviceKnownDevice KnownType => new SmartDeviceKnownDevice
		{
			Class = (int)Class,
			Manufacturer = Manufacturer,
			Type = TypeId
		};

		public virtual SmartDeviceClass Class { get; set; } = SmartDeviceClass.Unknown;

		/// <summary>
		/// Leaves SerialNumber and Node at zero, because Node is only derived in the serial
		/// constructor.
		/// </summary>
		public SmartDevice()
		{

		}

		public SmartDevice(int serial)
		{
			SerialNumber = serial;
			Node = serial - SNAPL_ID_OFFSET;
		}

		public override bool Equals(object obj)
		{
			return Equals(obj as SmartDevice);
		}

		public bool Equals(SmartDevice other)
		{
			return other != null &&
				   ProductId == other.ProductId &&
				   Name == other.Name &&
				   TypeId == other.TypeId &&
				   Class == other.Class &&
				   Manufacturer == other.Manufacturer &&
				   Node == other.Node &&
				   Rule == other.Rule;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}

		/// <summary>
		/// A clone's own list of the advanced parameters (null stays null).
		/// </summary>
		protected List<uint> CopyOfAdvancedParameters()
		{
			return AdvancedParameters == null ? null : new List<uint>(AdvancedParameters);
		}

		/// <summary>
		/// Going through the serial constructor recomputes Node, and the copied parameter list lets
		/// either object's list be edited without affecting the other.
		/// </summary>
		public virtual object Clone()
		{
			return new SmartDevice(SerialNumber)
			{
				Class = Class,
				Manufacturer = Manufacturer,
				Name = Functions.StringClone(Name, false),
				ProductId = ProductId,
				Rule = Rule,
				TypeId = TypeId,
				AdvancedParameters = CopyOfAdvancedParameters()
			};
		}
	}
}
