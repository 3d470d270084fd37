/*
 * Maps the XML configuration file, serialized as XmlFileConfiguration, with its version list and
 * its lists of wireless and smart devices.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GaltaLio.Domain.Emi.Xml {
  [XmlType("XmlFileConfiguration")]
  [Serializable]
  public class XmlConfiguration {
    [XmlElement("XmlFileVersion")]
    public string XmlFileVersion { get; set; }

    [XmlArray("Versions")]
    public List<XmlVersion> Versions { get; set; }

    public List<XmlWirelessDeviceBase> WirelessDevices { get; set; }

    public List<XmlSmartDeviceBase> SmartDevices {get;set;}

    /// <summary>
    /// Scans Versions in order and returns the value of the first exact, case-sensitive name match,
    /// or null if no name matches.
    /// </summary>
    public string GetVersion(string key)
    {
      string result = null;
      foreach (var version in Versions)
      {
        if (version.Name != key)
          continue;

        result = version.Value;
        break;
      }
      return result;
    }
  }
}
