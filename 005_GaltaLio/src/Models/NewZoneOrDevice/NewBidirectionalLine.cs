/*
 * Describes a new bidirectional line by its number and output role.
 */
namespace GaltaLio.Models.NewZoneOrDevice
{
    public class NewBidirectionalLine : NewZoneOrDevice
    {
        public bool IsRoleOutput;
        public short LineNumber;
    }
}
