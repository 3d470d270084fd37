/*
 * Carries the zone number and name for a new wired input.
 */
namespace GaltaLio.Models.NewZoneOrDevice
{
    public class NewWiredInput : NewZoneOrDevice
    {
        public ushort ZoneNumber { get; set; }
        public string Name { get; set; }
    }
}
