/*
 * Empty abstract base shared by the new zone and device models.
 */
namespace GaltaLio.Models.NewZoneOrDevice
{
    public abstract class NewZoneOrDevice
    {
    }
}
