using System;
using System.Collections.Generic;
using System.ComponentModel;
using GaltaLio.Tcl.Domain.Events.Types;

namespace GaltaLio.Tcl.Domain.Events.Types
{
    /// <summary>
    /// Fires once on each listed day at the hours and minutes of Time; the date and seconds are
    /// ignored.
    /// </summary>
    public interface ITclTimeEvent
    {
        ICollection<TclDayOfWeek> DaysOfWeek { get; set; }

        DateTime Time { get; set; }
    }

    /// <summary>
    /// The Description texts name the days for display; the script takes the first three letters
    /// of each name, which match the day abbreviations printed by "clock format %a".
    /// </summary>
    public enum TclDayOfWeek
    {
        [Description("MondayDescription")]
        Monday,
        
        [Description("TuesdayDescription")]
        Tuesday,
        
        [Description("WednesdayDescription")]
        Wednesday,
        
        [Description("ThursdayDescription")]
        Thursday,
        
        [Description("FridayDescription")]
        Friday,
        
        [Description("SaturdayDescription")]
        Saturday,
        
        [Description("SundayDescription")]
        Sunday
    }
}
