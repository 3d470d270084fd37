/*
 * Root of the XmlDeviceEvents document, holding class-wide settings as attributes and the list of
 * event types.
 */
using System.Collections.Generic;
using System.Xml.Serialization;

namespace GaltaLio.Domain.Monitor.XmlEventsSettings
{
  [XmlRoot("XmlDeviceEvents")]
  public class EventsList
  {
    [XmlAttribute]
    public MonitorEventClass Class { get; set;}

    [XmlAttribute]
    public string UseEventClass { get;set;}

    [XmlAttribute]
    public string ResourcePrefix { get;set;}

    [XmlAttribute]
    public string DetailPattern { get; set; }

    [XmlAttribute]
    public string Pattern { get; set; }

    [XmlAttribute]
    public string ExtraData { get; set; }

    [XmlAttribute]
    public bool UseEventTypeCode { get; set; }

    [XmlAttribute]
    public bool Enabled { get; set; }

    public List<EventType> EventTypes { get; set; }

    /// <summary>
    /// These defaults stay when the attributes are absent: empty Pattern and ExtraData, null
    /// UseEventClass and DetailPattern, and UseEventTypeCode and Enabled true.
    /// </summary>
    public EventsList()
    {
      EventTypes = new List<EventType>();
      UseEventClass = null;
      Pattern = "";
      ExtraData = "";
      DetailPattern = null;
      UseEventTypeCode = true;
      Enabled = true;
    }

    /// <summary>
    /// Copies every attribute setting but starts EventTypes empty, so the copy carries the settings
    /// without the event types. The source must not be null.
    /// </summary>
    public EventsList(EventsList source)
    {
      Class = source.Class;
      Enabled = source.Enabled;
      ResourcePrefix = source.ResourcePrefix;      
      Pattern = source.Pattern;
      ExtraData = source.ExtraData;
      DetailPattern = source.DetailPattern;
      UseEventTypeCode = source.UseEventTypeCode;
      EventTypes = new List<EventType>();
      UseEventClass = source.UseEventClass;
    }
  }
}
