/*
 * Base output contract: an id, a per-partition bool map, and cloning.
 */
using System.Collections.Generic;
using System;

namespace GaltaLio.Domain.Outputs
{
    public interface IOutput:ICloneable
    {
        ushort Id { get; set; }
        IDictionary<short, bool> Partitions { get; set; }
    }
}
