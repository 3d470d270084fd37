/*
 * Wireless device record that adds a reference to a user.
 */
using GaltaLio.Domain.Users;

namespace GaltaLio.Models.NewZoneOrDevice
{
    public class NewWirelessRemoteController : NewWirelessDevice
    {
        public IUser User { get; set; }
    }
}
