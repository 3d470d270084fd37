/*
 * Wireless smart tag record that adds a reference to a user.
 */
using GaltaLio.Domain.Users;

namespace GaltaLio.Models.NewZoneOrDevice
{
    public class NewWirelessSmartTag : NewWirelessDevice
    {
        public IUser User { get; set; }
    }
}
