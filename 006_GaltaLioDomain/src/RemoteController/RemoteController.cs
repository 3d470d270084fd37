/*
 * Key-fob style remote controller: a wireless device assigned to a user, with one function per
 * button. Equality requires the same device, the same user and the very same button-function
 * instances slot by slot. `Clone` copies the device and user deeply but copies the button array
 * shallowly, so a copy still compares equal to its source.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace GaltaLio.Domain.RemoteController
{
    public class RemoteController : IRemoteController, IUserAssignableWirelessDevice, ICloneable
    {
        public uint Id { get; set; }
        public IUser User { get; set; }
        public UniversalValue[] ButtonFunctions { get; set; }
        public WirelessDevice WirelessDevice { get; set; }
        public ICollection<SectionValue> SnapLSections { get; set; } = new List<SectionValue>();

        /// <summary>
        /// `Id` and `SnapLSections` are not compared. Matching device, user and button functions is
        /// enough for equality.
        /// </summary>
        public override bool Equals(object obj)
        {
            var rc = obj as RemoteController;
            if (rc == null)
            {
                return false;
            }
            if (!WirelessDevice.Equals(rc.WirelessDevice) || ButtonFunctions.Length != rc.ButtonFunctions.Length || !User.Equals(rc.User))
            {
                return false;
            }
            for (var i = 0; i < ButtonFunctions.Length; i++)
            {
                // Buttons match only when both slots hold the same `UniversalValue` object. A
                // separate instance with identical code and label counts as different.
                if (!ReferenceEquals(ButtonFunctions[i],rc.ButtonFunctions[i]))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// The user, device and sections get fresh clones.
        /// </summary>
        public object Clone()
        {
            IRemoteController item = this;
            var result = new RemoteController
            {
                Id = item.Id,
                User = item.User.Clone() as IUser,
                WirelessDevice = item.WirelessDevice.Clone() as WirelessDevice,
                SnapLSections = SnapLSections.Select(e => e.Clone() as SectionValue).ToList()
            };
            var buttonFunctionsLegth = item.ButtonFunctions.Length;
            result.ButtonFunctions = new UniversalValue[buttonFunctionsLegth];
            // Only the array is new; its slots point at the same `UniversalValue` instances. This
            // keeps the reference comparison in `Equals` true between the original and its copy.
            Array.Copy(item.ButtonFunctions, result.ButtonFunctions, buttonFunctionsLegth);
            return result;
        }
    }
}
