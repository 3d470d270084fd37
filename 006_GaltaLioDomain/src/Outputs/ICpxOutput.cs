/*
 * Extends IOutput with an output's name, type, duration, emergency-button flags and its SnapL
 * section values.
 */
using GaltaLio.Domain.Snap.Packets;
using System.Collections.Generic;

namespace GaltaLio.Domain.Outputs
{
    public interface ICpxOutput : IOutput
    {
        string Name { get; set; }
        OutputType Type { get; set; }
        uint Duration { get; set; }
        bool IsEmergencyButtonFire { get; set; }
        bool IsEmergencyButtonHelp { get; set; }
        bool IsEmergencyButtonPanic { get; set; }
        bool IsEmergencyButtonSilentAlarm { get; set; }
        /// <summary>
        /// IsBistable has no setter here, unlike every other member of this interface, so callers
        /// can only read it.
        /// </summary>
        bool IsBistable { get;}
        ICollection<SectionValue> SnapLSections { get; set; }
    }
}
