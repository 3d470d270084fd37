/*
 * Defines an event by source, name and detail, and lists the event sources. TclEventTypes attaches
 * Tcl names such as ev_src and ev_data to event fields through Description attributes. The builder
 * calls these names as commands when it builds its header and conditions.
 */
using System;
using System.ComponentModel;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;

namespace GaltaLio.Tcl.Domain.Events
{
    public interface ITclEvent : ICloneable
    {
        TclEventSource Source { get; }
        
        string Name { get; set; }

        string Detail { get; set; }
    }

    public enum TclEventSource
    {
        CPX, ZONE, TIME, ZW, SCENE,

        // Members that no name above stands for.
        Observable,
        Config
    }

    public enum TclEventTypes
    {
        [Description("ev_src")]
        Source,
        
        [Description("ev_name")]
        Name,
        
        [Description("ev_detail")]
        Detail,

        [Description("ev_data")]
        Data,
        
        [Description("ev_after")]
        After,
    }
}
