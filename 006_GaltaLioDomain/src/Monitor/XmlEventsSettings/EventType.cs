/*
 * Describes one event type in the events settings XML. Identifiers, codes, and index and fragment
 * settings are attributes; the details and an extra data scheme are nested.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GaltaLio.Domain.Monitor.XmlEventsSettings {
  public class EventType {
    [XmlAttribute]
    public int Type { get; set; }

    [XmlAttribute]
    public int Number { get; set; }
    
    [XmlAttribute]
    public string Code { get; set; }

    [XmlAttribute]
    public int StartingIndex { get; set; }
    
    [XmlAttribute]
    public int EventCount { get; set; }

    [XmlAttribute]
    public bool SmsRedirect { get;set;}
    
    [XmlAttribute]
    public bool Reports { get; set; }

    [XmlAttribute]
    public int VisibleIndexOffset { get; set; }

    [XmlAttribute]
    public int DetailListOffset { get; set; }

    [XmlAttribute]
    public string UseEventDetails { get; set; }

    [XmlAttribute]
    public CapsSelect CapsCount { get; set; }

    [XmlAttribute]
    public string DetailTransform { get; set; }

    [XmlAttribute]
    public string NamesSource { get; set; }

    [XmlAttribute]
    public string ExtraData { get; set; }

    [XmlAttribute]
    public string ExtraDataPattern { get; set; }

    [XmlAttribute]
    public string Device { get; set; }

    [XmlAttribute]
    public string DeviceExclude { get; set; }

    [XmlAttribute]
    public int NextFragmentIn { get; set; }

    public List<EventDetail> EventDetails { get; set; }

    public ExtraDataScheme ExtraDataScheme { get; set; }

    /// <summary>
    /// XmlSerializer builds the object with this constructor and then sets only the attributes that
    /// are present. Missing ones keep these values: Reports true, VisibleIndexOffset 1 and
    /// NextFragmentIn -1, with empty details and an empty scheme rather than null.
    /// </summary>
    public EventType() {
      Reports = true;
      VisibleIndexOffset = 1;
      EventDetails = new List<EventDetail>();
      ExtraDataScheme = new ExtraDataScheme();
      NextFragmentIn = -1;
    }
  }
}
