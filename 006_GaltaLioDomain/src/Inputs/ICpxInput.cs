/*
 * Extends IInput with per-input alarm settings: response type, interlocking, sensitivity, delay,
 * exit and arming behavior, chime, and a collection of section values.
 */
using GaltaLio.Domain.Snap.Packets;
using System;
using System.Collections.Generic;

namespace GaltaLio.Domain.Inputs
{
    public interface ICpxInput : IInput, ICloneable
    {
        InputResponseType ResponseType { get; set; }
        bool IsInterlocking { get; set; }
        /// <summary>
        /// A byte, so it holds only 0 through 255.
        /// </summary>
        byte InterlockingDisruptions { get; set; }
        /// <summary>
        /// Unsigned, so a negative sensitivity cannot be stored.
        /// </summary>
        uint Sensitivity { get; set; }
        bool IsInterlockingPermanent { get; set; }
        bool IsInterlockingAfterTimeForExit { get; set; }
        uint Delay { get; set; }
        bool IsAlarmAfterTimeForExit { get; set; }
        bool IsIgnoreDuringArming { get; set; }
        bool IsChime { get; set; }
        ICollection<SectionValue> SnapLSections { get; set; }
    }
}
