/*
 * Carries the output number and name for a new wired output.
 */
namespace GaltaLio.Models.NewZoneOrDevice
{
    public class NewWiredOutput : NewZoneOrDevice
    {
        public ushort OutputNumber { get; set; }
        public string Name { get; set; }
    }
}
