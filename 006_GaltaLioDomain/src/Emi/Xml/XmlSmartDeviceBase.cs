/*
 * Base shape of a smart device in the XML configuration: numeric identifiers, name, manufacturer
 * and rule as elements, plus advanced parameters. Class defaults to Unknown and subclasses may
 * override it.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using GaltaLio.Domain.SmartDevices;

namespace GaltaLio.Domain.Emi.Xml
{
  [Serializable]
  public abstract class XmlSmartDeviceBase
  {
    public abstract string XmlName { get; set; }

    [XmlElement]
    public int SerialNumber { get; set; }

    [XmlElement]
    public int ProductId { get; set; }

    [XmlElement]
    public string Name { get; set; }

    [XmlElement]
    public int TypeId { get; set; }

    [XmlElement]
    public int Manufacturer { get; set; }

    [XmlElement]
    public int Rule { get; set; }

    /// <summary>
    /// Written as one Advanced element that wraps an entry for each value.
    /// </summary>
    [XmlArray("Advanced")]
    public List<uint> AdvancedParameters { get; set; }

		public virtual SmartDeviceClass Class { get; set; } = SmartDeviceClass.Unknown;
  }
}
