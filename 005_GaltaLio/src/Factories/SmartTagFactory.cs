using System.Linq;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.WirelessDevices;
using System.Collections.Generic;
using GaltaLio.Domain.Users;

namespace GaltaLio.Factories
{
    /// <summary>
    /// Class used to create smart-tag instances
    /// </summary>
    public static class SmartTagFactory
    {
        /// <summary>
        /// Byte that is supposed to be used to indicate that the smart-tag is not assigned
        /// </summary>
        public static byte NotAssigned = 255;
        
        /// <summary>
        /// Creates the smart-tag instance with all possible default configurations
        /// </summary>
        /// <returns>Smart-tag instance</returns>
        public static SmartTag GetSmartTag (uint index)
        {
            // Only Id is set here; User and WirelessDevice are left to the SmartTag constructor.
            SmartTag smartTag = new SmartTag
            {
                Id = index
            };
            return smartTag;
        }

        /// <summary>
        /// Creates the smart-tag instance with all possible default configurations
        /// </summary>
        /// <param name="wirelessDevice">Designated wireless device</param>
        /// <returns>Smart-tag instance</returns>
        public static SmartTag GetSmartTag(WirelessDevice wirelessDevice)
        {
            // A new tag always starts with the unassigned user until one is matched.
            SmartTag smartTag = new SmartTag()
            {
                Id = wirelessDevice.Number,
                User = UserFactory.GetUnassignedUser(),
                WirelessDevice = wirelessDevice
            };
            return smartTag;
        }
        /// <summary>
        /// Creates the smart-tag instance with default configurations and assigned user
        /// </summary>
        /// <param name="wirelessDevice">Designated wireless device</param>
        /// <returns>Smart-tag instance</returns>
        public static SmartTag GetSmartTag(ICollection<IUser> users, WirelessDevice wirelessDevice)
        {
            SmartTag smartTag = GetSmartTag(wirelessDevice);
            // The user is matched by the Resync value of the device's Keeloq counter.
            // SingleOrDefault throws if two users share that Id; with no match the tag falls back
            // to the unassigned user.
            smartTag.User = users.SingleOrDefault(e => e.Id == wirelessDevice.KeeloqCounter.Resync) ?? UserFactory.GetUnassignedUser();
            return smartTag;
        }
        
        /// <summary>
        /// Creates a copy of the given smart-tag
        /// </summary>
        /// <param name="smartTag">Smart-tag which is supposed to be copied</param>
        /// <returns>Clone of the smart-tag</returns>
        public static SmartTag GetSmartTag(ISmartTag smartTag)
        {
            // User, wireless device and each Snap section are cloned so the copy is independent of
            // the source; a Clone of the wrong type leaves that member null.
            SmartTag newSmartTag = new SmartTag
            {
                Id = smartTag.Id,
                User = smartTag.User.Clone() as Domain.Users.IUser,
                WirelessDevice = smartTag.WirelessDevice.Clone() as WirelessDevice,
                SnapLSections = smartTag.SnapLSections.Select(e => e.Clone() as Domain.Snap.Packets.SectionValue).ToList()
            };
            return newSmartTag;
        }
    }
}
