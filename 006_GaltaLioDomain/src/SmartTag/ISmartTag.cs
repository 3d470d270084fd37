using GaltaLio.Domain.WirelessDevices;

namespace GaltaLio.Domain.SmartTag
{
    /// <summary>
    /// Key tag assigned to a user.
    /// </summary>
    public interface ISmartTag : IUserAssignableWirelessDevice
    {
    }
}
