/*
 * Holds one version entry, written as a Version element with a name attribute and a Value child
 * element.
 */
using System;
using System.Xml.Serialization;

namespace GaltaLio.Domain.Emi.Xml
{
  [XmlType("Version")]
  [Serializable]
  public class XmlVersion
  {
    [XmlAttribute("name")]
    public string Name { get; set; }

    [XmlElement("Value")]
    public string Value { get; set; }
  }
}
