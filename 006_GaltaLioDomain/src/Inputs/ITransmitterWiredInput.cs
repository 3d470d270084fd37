/*
 * Extends IInput with wired input settings: sensitivity, interlocking with a violation count and
 * duration, response type, and a lock flag.
 */
using System;

namespace GaltaLio.Domain.Inputs
{
    public interface ITransmitterWiredInput : IInput, ICloneable
    {
        UInt32 Sensitivity { get; set; }
        bool IsInterlocking { get; set; }
        UInt32 InterlockingViolations { get; set; }
        UInt32 InterlockingDuration { get; set; }
        InputResponseType ResponseType { get; set; }
        bool IsLocked { get; set; }
    }
}
