/*
 * A rule pairs events with actions under a name. JSON conversion of the interface goes through
 * ConcreteTypeConverter, with TclRule as its second type argument. SmartHomeTriggerType lists
 * events and timetable as trigger kinds.
 */
using System;
using System.Collections.Generic;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Configuration;
using GaltaLio.Tcl.Domain.Events;
using GaltaLio.Tcl.Domain.Scenes;
using GaltaLio.Utils.JsonConverters;
using Newtonsoft.Json;

namespace GaltaLio.Tcl.Domain.Rules
{
    [JsonConverter(typeof(ConcreteTypeConverter<ITclRule, TclRule>))]
    public interface ITclRule : ICloneable
    {
        string Name { get; set; }

        IEnumerable<TclAction> Actions { get; set; }

        IEnumerable<TclEvent> Events { get; set; }
    }

    public enum SmartHomeTriggerType
    {
        Events, Timetable
    }
}
