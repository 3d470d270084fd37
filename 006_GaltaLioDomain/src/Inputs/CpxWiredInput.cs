/*
 * Concrete Input subclass that supplies Clone, which returns a new CpxWiredInput carrying a copy
 * of each property Input declares.
 */
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Utils;
using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Domain.Inputs
{
    public class CpxWiredInput : Input
    {
        #region Constants

        public const int SNAPL_ID_OFFSET = 1000;

        #endregion

        /// <summary>
        /// Partitions is copied into a new dictionary (null stays null), and each SnapLSections
        /// element is cloned into a new list, so changes to the copy's collections don't reach this
        /// input. An element whose Clone result is not a SectionValue becomes null through the as
        /// cast.
        /// </summary>
        public override object Clone()
        {
            var source = (ICpxInput) this;

            // Name.StringClone is called with no null check.
            return new CpxWiredInput()
            {
                Delay = source.Delay,
                Id = source.Id,
                InterlockingDisruptions = source.InterlockingDisruptions,
                IsAlarmAfterTimeForExit = source.IsAlarmAfterTimeForExit,
                IsChime = source.IsChime,
                IsIgnoreDuringArming = source.IsIgnoreDuringArming,
                IsInterlocking = source.IsInterlocking,
                IsInterlockingAfterTimeForExit = source.IsInterlockingAfterTimeForExit,
                IsInterlockingPermanent = source.IsInterlockingPermanent,
                Mode = source.Mode,
                Name = source.Name.StringClone(), //свойства - типа значения, клонировать не нужно
                ResponseType = source.ResponseType,
                Sensitivity = source.Sensitivity,
                Partitions = source.Partitions == null ? null : new Dictionary<short, bool>(source.Partitions),
                SnapLSections = SnapLSections.Select(e => e.Clone() as SectionValue).ToList(),
            };
        }
    }
}
