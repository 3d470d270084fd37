/*
 * Extension methods that map System.DayOfWeek to TclDayOfWeek and turn a TclDayOfWeek into a
 * DayOfWeekModel with a localized shortcut and a selection flag. They also format doubles with a
 * fixed number of decimals under en-US rules.
 */
using System;
using System.Globalization;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using GaltaLio.Resources;
using GaltaLio.Tcl.Domain.Events.Types;

namespace BrabeTia.MvvmApp.Utils
{
    public static class StaticConverters
    {
        #region Public methods

        public static TclDayOfWeek ToTclDayOfWeek(this DayOfWeek dayOfWeek)
        {
            switch (dayOfWeek)
            {
                case DayOfWeek.Monday:
                    return TclDayOfWeek.Monday;
                case DayOfWeek.Tuesday:
                    return TclDayOfWeek.Tuesday;
                case DayOfWeek.Wednesday:
                    return TclDayOfWeek.Wednesday;
                case DayOfWeek.Thursday:
                    return TclDayOfWeek.Thursday;
                case DayOfWeek.Friday:
                    return TclDayOfWeek.Friday;
                case DayOfWeek.Saturday:
                    return TclDayOfWeek.Saturday;
                case DayOfWeek.Sunday:
                    return TclDayOfWeek.Sunday;
                // This is reached only for values outside the seven named days, such as a cast
                // integer, and those map to Monday.
                default:
                    return TclDayOfWeek.Monday;
            }
        }

        public static DayOfWeekModel ToItemModel(this TclDayOfWeek dayOfWeek)
        {
            // The one-argument overload always marks the day as selected.
            return dayOfWeek.ToItemModel(true);
        }

        public static DayOfWeekModel ToItemModel(this TclDayOfWeek dayOfWeek, bool selected)
        {
            switch (dayOfWeek)
            {
                case TclDayOfWeek.Monday:
                    return new DayOfWeekModel() {DayOfWeek = DayOfWeek.Monday, ShortCut = Resource.MondayShortcut, IsSelected = selected};
                case TclDayOfWeek.Tuesday:
                    return new DayOfWeekModel() {DayOfWeek = DayOfWeek.Tuesday, ShortCut = Resource.TuesdayShortcut, IsSelected = selected};
                case TclDayOfWeek.Wednesday:
                    return new DayOfWeekModel() {DayOfWeek = DayOfWeek.Wednesday, ShortCut = Resource.WednesdayShortcut, IsSelected = selected};
                case TclDayOfWeek.Thursday:
                    return new DayOfWeekModel() {DayOfWeek = DayOfWeek.Thursday, ShortCut = Resource.ThursdayShortcut, IsSelected = selected};
                case TclDayOfWeek.Friday:
                    return new DayOfWeekModel() {DayOfWeek = DayOfWeek.Friday, ShortCut = Resource.FridayShortcut, IsSelected = selected};
                case TclDayOfWeek.Saturday:
                    return new DayOfWeekModel() {DayOfWeek = DayOfWeek.Saturday, ShortCut = Resource.SaturdayShortcut, IsSelected = selected};
                case TclDayOfWeek.Sunday:
                    return new DayOfWeekModel() {DayOfWeek = DayOfWeek.Sunday, ShortCut = Resource.SundayShortcut, IsSelected = selected};
                // An unnamed value yields a model from the parameterless constructor with no day,
                // shortcut or selection set here. This differs from the Monday fallback in
                // ToTclDayOfWeek.
                default:
                    return new DayOfWeekModel();
            }
        }

        public static string AsFloatingPoint(this double value)
        {
            // Defaults to one decimal, so 2.46 becomes "2.5".
            return value.AsFloatingPoint(1);
        }

        public static string AsFloatingPoint(this double value, uint decimals)
        {
            // The F format rounds or pads to the given number of decimals, and en-US uses a period
            // separator whatever the current culture is. For example, 1234.5 with decimals 2 gives
            // "1234.50".
            return value.ToString($"F{decimals}", new CultureInfo("en-US"));
        }

        #endregion  
    }
}
