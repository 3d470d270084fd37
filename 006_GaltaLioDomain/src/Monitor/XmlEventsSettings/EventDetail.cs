/*
 * Holds one event detail as XML attributes: a number, two codes, a delete flag and a resource key.
 */
using System.Xml.Serialization;

namespace GaltaLio.Domain.Monitor.XmlEventsSettings
{
  public class EventDetail
  {
    [XmlAttribute]
    public int Number { get;set;}

    [XmlAttribute]
    public string Code { get; set; }

    [XmlAttribute]
    public string Code2 { get; set; }

    [XmlAttribute]
    public bool Delete { get; set; }

    [XmlAttribute]
    public string ResKey { get; set; }
  }
}
