/*
 * A named scene holding its actions. JSON conversion of the interface goes through
 * ConcreteTypeConverter, with TclScene as its second type argument.
 */
using System;
using System.Collections.Generic;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Utils.JsonConverters;
using Newtonsoft.Json;

namespace GaltaLio.Tcl.Domain.Scenes
{
    [JsonConverter(typeof(ConcreteTypeConverter<ITclScene, TclScene>))]
    public interface ITclScene : ICloneable
    {
        string Name { get; set; }

        IEnumerable<TclAction> Actions { get; set; }
    }
}
