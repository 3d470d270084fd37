/*
 * Holds one device event's ids, code and description.
 */
namespace GaltaLio.Domain.Monitor.XmlEventsSettings {
  public class DeviceEvent {
    public byte TypeId { get; set; }
    public byte EventId { get; set; }
    public string Code { get; set; }
    public string EventDescription { get; set; }
    /// <summary>
    /// Takes eventId before typeId, the reverse of the property order, so check the argument order
    /// at call sites.
    /// </summary>
    public DeviceEvent(byte eventId, byte typeId, string code, string eventDescription) {
      EventId = eventId;
      TypeId = typeId;
      Code = code;
      EventDescription = eventDescription;
    }
  }
}
