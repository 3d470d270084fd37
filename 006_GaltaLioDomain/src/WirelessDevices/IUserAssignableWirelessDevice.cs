/*
 * A wireless device that can be assigned to a user. It carries an id, the assigned user, the
 * underlying WirelessDevice and SnapL section values, and it can be cloned.
 */
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.Users;
using System;
using System.Collections.Generic;

namespace GaltaLio.Domain.WirelessDevices
{
    public interface IUserAssignableWirelessDevice : ICloneable
    {
        uint Id { get; set; }

        IUser User { get; set; }

        WirelessDevice WirelessDevice { get; set; }

        ICollection<SectionValue> SnapLSections { get; set; }
    }
}
