/*
 * Holds the XML forms for dimmer and door/window devices, plus the PIR, thermostat and wallplug
 * devices with their XML forms. Each device class adds its own state to SmartDevice and converts
 * to its XML form, replacing null advanced parameters with an empty list. Each one clones through
 * the serial constructor with a copied parameter list and extends base equality with its own
 * fields. Thermostat and wallplug look up scale bounds in per-manufacturer tables, falling back to
 * fixed defaults for unlisted manufacturers.
 */
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Utils;
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GaltaLio.Domain.SmartDevices
{
	/// <summary>
	/// XML form filled by SmartDeviceDimmer.GetXmlSmartDevice; XmlSerializer writes each marked
	/// property as its own element.
	/// </summary>
	public class XmlSmartDeviceDimmer : XmlSmartDeviceBase
	{
		[XmlElement]
		public int BasicState { get; set; }
		[XmlElement]
		public int DimmerLevel { get; set; }
		[XmlElement]
		public int DimmerTime { get; set; }
		[XmlElement]
		public override SmartDeviceClass Class { get; set; } = SmartDeviceClass.Dimmer;
		[XmlElement]
		public int LineOut { get; set; }
		public override string XmlName { get; set; } = "XmlSmartDeviceDimmer";
	}

	/// <summary>
	/// XML form filled by SmartDeviceDoorWindow.GetXmlSmartDevice, carrying the same three contact
	/// fields.
	/// </summary>
	public class XmlSmartDeviceDoorWindow : XmlSmartDeviceBase
	{
		[XmlElement]
		public int BasicState { get; set; }
		[XmlElement]
		public int AlarmState { get; set; }
		[XmlElement]
		public override SmartDeviceClass Class { get; set; } = SmartDeviceClass.DoorWindow;
		[XmlElement]
		public int LineIn { get; set; }
		public override string XmlName { get; set; } = "XmlSmartDeviceDoorWindow";
	}

	/// <summary>
	/// Motion-sensor device with the same input, basic and alarm fields as the door/window contact;
	/// it differs only in class, icon and XML form.
	/// </summary>
	[SmartDeviceAttribute]
	public class SmartDevicePIR : SmartDevice, ISmartDeviceInput, ISmartDeviceBasic, ISmartDeviceAlarm, IEquatable<SmartDevicePIR>
	{
		public int BasicState { get; set; }
		public int AlarmState { get; set; }
		public override SmartDeviceClass Class { get; set; } = SmartDeviceClass.PIR;
		public int LineIn { get; set; }
		public override string IconResourceName => "Dribble";
		/// <summary>
		/// An empty list stands in for null advanced parameters in the XML form.
		/// </summary>
		public override XmlSmartDeviceBase GetXmlSmartDevice()
		{
			return new XmlSmartDevicePIR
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

		public SmartDevicePIR()
		{
		}

		public SmartDevicePIR(int serial) : base(serial)
		{
		}

		public override object Clone()
		{
			// Built from the same serial so Node is recomputed; the parameter list is a separate
			// copy.
			return new SmartDevicePIR(SerialNumber)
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
			return Equals(obj as SmartDevicePIR);
		}

		/// <summary>
		/// Adds the sensor's three fields to the base comparison; a null other fails in
		/// base.Equals.
		/// </summary>
		public bool Equals(SmartDevicePIR other)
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

	/// <summary>
	/// XML form filled by SmartDevicePIR.GetXmlSmartDevice.
	/// </summary>
	public class XmlSmartDevicePIR : XmlSmartDeviceBase
	{
		[XmlElement]
		public int BasicState { get; set; }
		[XmlElement]
		public int AlarmState { get; set; }
		[XmlElement]
		public override SmartDeviceClass Class { get; set; } = SmartDeviceClass.PIR;
		[XmlElement]
		public int LineIn { get; set; }
		public override string XmlName { get; set; } = "SmartDevicePIR";
	}

	/// <summary>
	/// Thermostat whose Class override has no initializer, so a new instance reports the enum's
	/// zero value until Class is set.
	/// </summary>
	[SmartDeviceAttribute]
	public class SmartDeviceThermostat : SmartDevice, IEquatable<SmartDeviceThermostat>
	{
		public override SmartDeviceClass Class { get; set; }
		public double TemperatureCurrent { get; set; }
		public double TemperatureSet { get; set; }
		public int PowerLevel { get; set; }

		/// <summary>
		/// Lower scale bounds by manufacturer; TemperatureMin falls back to 0.0 for manufacturers
		/// not listed.
		/// </summary>
		private readonly Dictionary<int, double> TemperatureScaleMin = new Dictionary<int, double>()
		{
			[271] = 10,
			[328] = 0,
			[614] = 0
		};

		/// <summary>
		/// Upper scale bounds by manufacturer; TemperatureMax falls back to 40.0 for manufacturers
		/// not listed.
		/// </summary>
		private readonly Dictionary<int, double> TemperatureScaleMax = new Dictionary<int, double>()
		{
			[271] = 30,
			[328] = 40,
			[614] = 40
		};

		/// <summary>
		/// Manufacturer 271 gives 10, while 328, 614 or any unlisted code gives 0.
		/// </summary>
		public double TemperatureMin
		{
			get
			{
				if (!TemperatureScaleMin.ContainsKey(Manufacturer))
					return 0.0;

				return TemperatureScaleMin[Manufacturer];
			}
		}

		/// <summary>
		/// Manufacturer 271 gives 30, while 328, 614 or any unlisted code gives 40.
		/// </summary>
		public double TemperatureMax
		{
			get
			{
				if (!TemperatureScaleMax.ContainsKey(Manufacturer))
					return 40.0;

				return TemperatureScaleMax[Manufacturer];
			}
		}

		public override string IconResourceName => "ThermometerLines";

		public override XmlSmartDeviceBase GetXmlSmartDevice()
		{
			return new XmlSmartDeviceThermostat
			{
				Class = Class,
				Manufacturer = Manufacturer,
				Name = Name,
				ProductId = ProductId,
				Rule = Rule,
				SerialNumber = SerialNumber,
				TemperatureCurrent = TemperatureCurrent,
				TemperatureSet = TemperatureSet,
				TypeId = TypeId,
				AdvancedParameters = AdvancedParameters ?? new List<uint>()
			};
		}

		/// <summary>
		/// TemperatureCurrent starts at -1.0 in both constructors; Clone then overwrites it with
		/// the source value.
		/// </summary>
		public SmartDeviceThermostat()
		{
			TemperatureCurrent = -1.0;
		}

		public SmartDeviceThermostat(int serial) : base(serial)
		{
			TemperatureCurrent = -1.0;
		}

		public override object Clone()
		{
			return new SmartDeviceThermostat(SerialNumber)
			{
				Class = Class,
				Manufacturer = Manufacturer,
				Name = Functions.StringClone(Name, false),
				ProductId = ProductId,
				Rule = Rule,
				TypeId = TypeId,
				TemperatureCurrent = TemperatureCurrent,
				TemperatureSet = TemperatureSet,
				PowerLevel = PowerLevel,
				AdvancedParameters = CopyOfAdvancedParameters()
			};
		}

		public override bool Equals(object obj)
		{
			return Equals(obj as SmartDeviceThermostat);
		}

		/// <summary>
		/// PowerLevel is not compared, so thermostats that differ only in power level are equal.
		/// </summary>
		public bool Equals(SmartDeviceThermostat other)
		{
			return base.Equals(other) &&
				   TemperatureCurrent == other.TemperatureCurrent &&
				   TemperatureSet == other.TemperatureSet;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
	}

	/// <summary>
	/// XML form filled by SmartDeviceThermostat.GetXmlSmartDevice, holding the current and set
	/// temperatures.
	/// </summary>
	public class XmlSmartDeviceThermostat : XmlSmartDeviceBase
	{
		[XmlElement]
		public override SmartDeviceClass Class { get; set; }
		[XmlElement]
		public double TemperatureCurrent { get; set; }
		[XmlElement]
		public double TemperatureSet { get; set; }
		public override string XmlName { get; set; } = "SmartDeviceThermostat";
	}

	/// <summary>
	/// Wall plug device with basic state, an output line and per-manufacturer power bounds.
	/// </summary>
	[SmartDeviceAttribute]
	public class SmartDeviceWallplug : SmartDevice, ISmartDeviceOutput, ISmartDeviceBasic, IEquatable<SmartDeviceWallplug>
	{
		public int BasicState { get; set; }
		public override SmartDeviceClass Class { get; set; } = SmartDeviceClass.Wallplug;
		public int LineOut { get; set; }

		/// <summary>
		/// The three listed manufacturers share the 0 to 2500 range, and the properties below
		/// return the same bounds for unlisted ones, so every manufacturer sees 0 to 2500.
		/// </summary>
		private readonly Dictionary<int, int> PowerScaleMin = new Dictionary<int, int>()
		{
			[271] = 0,
			[328] = 0,
			[614] = 0
		};

		private readonly Dictionary<int, int> PowerScaleMax = new Dictionary<int, int>()
		{
			[271] = 2500,
			[328] = 2500,
			[614] = 2500
		};

		public int PowerLevelMin
		{
			get
			{
				if (!PowerScaleMin.ContainsKey(Manufacturer))
					return 0;

				return PowerScaleMin[Manufacturer];
			}
		}

		public int PowerLevelMax
		{
			get
			{
				if (!PowerScaleMax.ContainsKey(Manufacturer))
					return 2500;

				return PowerScaleMax[Manufacturer];
			}
		}
		public override string IconResourceName => "PowerSocket";
		/// <summary>
		/// Null AdvancedParameters becomes an empty list in the XML form.
		/// </summary>
		public override XmlSmartDeviceBase GetXmlSmartDevice()
		{
			return new XmlSmartDeviceWallplug
			{
				BasicState = BasicState,
				Class = Class,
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

		public SmartDeviceWallplug()
		{
		}

		public SmartDeviceWallplug(int serial) : base(serial)
		{
		}

		public override object Clone()
		{
			return new SmartDeviceWallplug(SerialNumber)
			{
				Class = Class,
				Manufacturer = Manufacturer,
				Name = Functions.StringClone(Name, false),
				ProductId = ProductId,
				Rule = Rule,
				TypeId = TypeId,
				BasicState = BasicState,
				LineOut = LineOut,
				AdvancedParameters = CopyOfAdvancedParameters()
			};
		}

		public override bool Equals(object obj)
		{
			return Equals(obj as SmartDeviceWallplug);
		}

		/// <summary>
		/// A null other fails in base.Equals before BasicState or LineOut is read.
		/// </summary>
		public bool Equals(SmartDeviceWallplug other)
		{
			return base.Equals(other) &&
				   BasicState == other.BasicState &&
				   LineOut == other.LineOut;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode();
		}
	}

	/// <summary>
	/// XML form filled by SmartDeviceWallplug.GetXmlSmartDevice.
	/// </summary>
	public class XmlSmartDeviceWallplug : XmlSmartDeviceBase
	{
		[XmlElement]
		public int BasicState { get; set; }
		[XmlElement]
		public override SmartDeviceClass Class { get; set; } = SmartDeviceClass.Wallplug;
		[XmlElement]
		public int LineOut { get; set; }
		public override string XmlName { get; set; } = "SmartDeviceWallplug";
	}
}
