/*
 * For concrete TclEvent subclasses this resolver reports no converter, so nested reads with it use
 * default object handling; other types keep the base lookup.
 */
using System;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;

namespace GaltaLio.Tcl.Domain.Events.JsonConverters
{
    public class EventContractResolver : DefaultContractResolver
    {
        protected override JsonConverter ResolveContractConverter(Type objectType) =>
            typeof(TclEvent).IsAssignableFrom(objectType) && !objectType.IsAbstract
                ? null
                : base.ResolveContractConverter(objectType);
    }
}
