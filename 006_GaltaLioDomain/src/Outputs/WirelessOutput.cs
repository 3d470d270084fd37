/*
 * Output attached to a wireless device. It extends the shared output settings with the device
 * reference, and it widens both equality and copying to cover that device.
 */
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Utils;
using JetBrains.Annotations;
using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Domain.Outputs
{
    [PublicAPI]
    public class WirelessOutput : CpxOutput, ICpxWirelessOutput
    {
        public WirelessDevice WirelessDevice { get; set; }

        public ushort OutputNumberOffset { get; }

        /// <summary>
        /// The device is compared before the shared fields. Unequal devices return false before
        /// `CpxOutput.Equals` runs its partition and field checks.
        /// </summary>
        public override bool Equals(object obj)
        {
            var wirelessOutput = obj as WirelessOutput;
            if (wirelessOutput == null)
            {
                return false;
            }
            if (!WirelessDevice.Equals(wirelessOutput.WirelessDevice))
            {
                return false;
            }

            return base.Equals(obj);
        }
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        /// <summary>
        /// Unlike the wired copy, this one also clones the `WirelessDevice`. It builds new
        /// partition and section collections, so the copy shares no mutable parts with the source.
        /// </summary>
        public override object Clone()
        {
            ICpxWirelessOutput item = this;
            return new WirelessOutput
            {
                Id = item.Id,
                Duration = item.Duration,
                Name = item.Name.StringClone(),
                Partitions = new Dictionary<short, bool>(item.Partitions),
                Type = item.Type,
                WirelessDevice = item.WirelessDevice.Clone() as WirelessDevice,
                SnapLSections = SnapLSections.Select(e => e.Clone() as SectionValue).ToList(),
                IsEmergencyButtonFire = item.IsEmergencyButtonFire,
                IsEmergencyButtonHelp = item.IsEmergencyButtonHelp,
                IsEmergencyButtonPanic = item.IsEmergencyButtonPanic,
                IsEmergencyButtonSilentAlarm = IsEmergencyButtonSilentAlarm
            };
        }
    }
}
