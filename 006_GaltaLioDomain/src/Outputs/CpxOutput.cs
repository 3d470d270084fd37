/*
 * Base type for alarm-panel outputs, holding the settings shared by the wired and wireless kinds:
 * identity, type, an on-time in `Duration`, four emergency-button flags, a partition map and a
 * list of section values. Subclasses supply `Clone`. `Equals` compares the active partitions first
 * and then the scalar settings.
 */
using GaltaLio.Domain.Snap.Packets;
using JetBrains.Annotations;
using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Domain.Outputs
{
    [PublicAPI]
    public abstract class CpxOutput : ICpxOutput
    {
        public abstract object Clone();

        public ushort Id { get; set; }

        public string Name { get; set; }

        public OutputType Type { get; set; }

        public uint Duration { get; set; }

        public bool IsEmergencyButtonFire { get; set; }

        public bool IsEmergencyButtonHelp { get; set; }

        public bool IsEmergencyButtonPanic { get; set; }

        public bool IsEmergencyButtonSilentAlarm { get; set; }

        /// <summary>
        /// A zero `Duration` means the output has no timed switch-off and counts as bistable. Any
        /// positive value, for example 5, makes it non-bistable.
        /// </summary>
        public bool IsBistable => Duration == 0;

        public IDictionary<short, bool> Partitions { get; set; }

        public ICollection<SectionValue> SnapLSections { get; set; } = new List<SectionValue>();

        /// <summary>
        /// Both collections start empty rather than null, so `Equals` and the subclass `Clone`
        /// methods can enumerate `Partitions` without a null check.
        /// </summary>
        protected CpxOutput()
        {
            Partitions = new Dictionary<short, bool>();
            SnapLSections = new List<SectionValue>();
        }

        public override bool Equals(object obj)
        {
            var output = obj as CpxOutput;
            if (output == null)
            {
                return false;
            }

            // Only partitions mapped to true take part in the comparison, so a false entry and a
            // missing key are treated the same. For example, {1:true, 2:false} matches {1:true}.
            var thisTrueList = Partitions.Where(e => e.Value).ToList();
            var outputTrueList = output.Partitions.Where(e => e.Value).ToList();

            if (thisTrueList.Count() != outputTrueList.Count())
            {
                return false;
            }

            // Keys are matched position by position, in each dictionary's enumeration order, not
            // as sets.
            for (var j = 0; j < thisTrueList.Count(); j++)
            {
                if (thisTrueList.ElementAt(j).Key != outputTrueList.ElementAt(j).Key)
                {
                    return false;
                }
            }

            // These are the remaining fields that decide equality. `SnapLSections` has no part in
            // it.
            if (Id != output.Id
                || Name != output.Name
                || Type != output.Type
                || Duration != output.Duration
                || IsEmergencyButtonFire != output.IsEmergencyButtonFire
                || IsEmergencyButtonHelp != output.IsEmergencyButtonHelp
                || IsEmergencyButtonPanic != output.IsEmergencyButtonPanic
                || IsEmergencyButtonSilentAlarm != output.IsEmergencyButtonSilentAlarm)
            {
                return false;
            }

            return true;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
