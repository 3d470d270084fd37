/*
 * A user-assignable wireless remote with an array of button functions.
 */
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Utils;

namespace GaltaLio.Domain.RemoteController
{
    public interface IRemoteController:IUserAssignableWirelessDevice
    {
        UniversalValue[] ButtonFunctions { get; set; }
    }
}
