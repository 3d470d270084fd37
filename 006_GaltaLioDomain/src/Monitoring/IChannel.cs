/*
 * A cloneable channel with a settable byte priority and a read-only type.
 */
using System;

namespace GaltaLio.Domain.Monitoring
{
    public interface IChannel : ICloneable
    {
        byte Priority { get; set; }
        ChannelType Type { get; }
    }
}
