/*
 * Holds one extra data entry of an event: type, offset, flags and join text as attributes, plus
 * its own detail list.
 */
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GaltaLio.Domain.Monitor.XmlEventsSettings
{
  public class ExtraData
  {
    [XmlAttribute]
    public EventDataType Type { get; set; }

    [XmlAttribute]
    public int Offset { get; set; }

    [XmlAttribute]
    public string UseEventDetails { get; set; }

    [XmlAttribute]
    public string NamesSource { get; set; }

    [XmlAttribute]
    public int Flags { get; set; }
    
    [XmlAttribute]
    public string Join { get; set; }

    public List<EventDetail> EventDetails { get; set; }

    /// <summary>
    /// Type starts at None, Join empty and EventDetails empty, and absent attributes leave these
    /// values.
    /// </summary>
    public ExtraData()
    {
      Type = EventDataType.None;
      EventDetails = new List<EventDetail>();
      Join = "";
    }
  }
}
