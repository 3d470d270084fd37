/*
 * A named list of event details, with Name written as an attribute.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GaltaLio.Domain.Monitor.XmlEventsSettings {
  public class EventDetailsList {
    [XmlAttribute]
    public string Name { get; set; }

    public List<EventDetail> EventDetails { get; set; }

    /// <summary>
    /// Starts with an empty list, so XML without details still yields a usable list.
    /// </summary>
    public EventDetailsList() {
      EventDetails = new List<EventDetail>();
    }
  }
}
