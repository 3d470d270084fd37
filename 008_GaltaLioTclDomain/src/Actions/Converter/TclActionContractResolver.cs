/*
 * For concrete TclAction subclasses this resolver reports no converter, so they get default
 * contracts; every other type keeps the base lookup.
 */
using System;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;

namespace GaltaLio.Tcl.Domain.Actions.Converter
{
    public class TclActionContractResolver : DefaultContractResolver
    {
        protected override JsonConverter ResolveContractConverter(Type objectType) =>
            typeof(TclAction).IsAssignableFrom(objectType) && !objectType.IsAbstract
                ? null
                : base.ResolveContractConverter(objectType);
    }
}
