/*
 * Base contract for inputs. JsonSubtypes reads a JSON object as TransmitterWiredInput when the
 * object has a property named TransmitterWiredInput.
 */
using JsonSubTypes;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;

namespace GaltaLio.Domain.Inputs
{
    [JsonConverter(typeof(JsonSubtypes))]
    [JsonSubtypes.KnownSubTypeWithProperty(typeof(TransmitterWiredInput), nameof(TransmitterWiredInput))]
    public interface IInput: ICloneable
    {
        Int16 Id { get; set; }
        string Name { get; set; }
        InputMode Mode { get; set; }
        /// <summary>
        /// Keyed by Int16, the same type as Id, with one bool per key.
        /// </summary>
        IDictionary<Int16, bool> Partitions { get; set; }
    }
}
