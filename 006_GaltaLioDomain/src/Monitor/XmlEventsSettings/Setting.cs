/*
 * Holds a key and value pair, serialized as two XML attributes.
 */
using System.Xml.Serialization;

namespace GaltaLio.Domain.Monitor.XmlEventsSettings {
  public class Setting {
    [XmlAttribute]
    public string Key { get; set; }
     
    [XmlAttribute]
    public string Value { get; set; }
  }

  
}
