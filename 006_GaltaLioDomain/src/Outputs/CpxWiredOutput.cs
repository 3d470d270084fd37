/*
 * Concrete wired output that adds only a copy operation to the shared output settings.
 */
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Utils;
using JetBrains.Annotations;
using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Domain.Outputs
{
    [PublicAPI]
    public class CpxWiredOutput : CpxOutput
    {
        public const int SNAPL_ID_OFFSET = 2000;

        /// <summary>
        /// Builds a new instance with its own partition dictionary and a freshly cloned
        /// `SectionValue` for each section. Later edits to the copy's partitions or sections
        /// therefore leave the original unchanged.
        /// </summary>
        public override object Clone()
        {
            ICpxOutput item = this;
            return new CpxWiredOutput
            {
                Id = item.Id,
                Duration = item.Duration,
                Name = item.Name.StringClone(),
                Partitions = new Dictionary<short, bool>(item.Partitions),
                Type = item.Type,
                SnapLSections = SnapLSections.Select(e => e.Clone() as SectionValue).ToList(),
                IsEmergencyButtonFire = item.IsEmergencyButtonFire,
                IsEmergencyButtonHelp = item.IsEmergencyButtonHelp,
                IsEmergencyButtonPanic = item.IsEmergencyButtonPanic,
                IsEmergencyButtonSilentAlarm = item.IsEmergencyButtonSilentAlarm
            };
        }
    }
}
