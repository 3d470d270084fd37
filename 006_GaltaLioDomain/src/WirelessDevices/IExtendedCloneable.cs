/*
 * Cloning that takes an extra object argument and returns object.
 */
namespace GaltaLio.Domain.WirelessDevices
{
    public interface IExtendedCloneable
    {
        object ExtendedClone(object usingElement);
    }
}
