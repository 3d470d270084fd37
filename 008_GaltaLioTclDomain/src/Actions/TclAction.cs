/*
 * Abstract, cloneable action base that JSON reads through TclActionsConverter; subclasses supply
 * Type and Clone, and base equality matches actions of equal Type.
 */
using System;
using GaltaLio.Tcl.Domain.Actions.Converter;
using Newtonsoft.Json;

namespace GaltaLio.Tcl.Domain.Actions
{
    [JsonConverter(typeof(TclActionsConverter))]
    public abstract class TclAction : ICloneable
    {
        public abstract TclActionType Type { get; } 

        public abstract object Clone();

        public virtual string GetActionText() => string.Empty;

        public override bool Equals(object obj) => obj is TclAction action && action.Type == Type;
    }
}
