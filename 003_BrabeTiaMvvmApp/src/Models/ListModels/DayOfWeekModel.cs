/*
 * Holds one weekday for a day picker, with a short label and a selection flag that starts true.
 */
using System;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class DayOfWeekModel
    {
        public DayOfWeek DayOfWeek { get; set; }

        public string ShortCut { get; set; }

        public bool IsSelected { get; set; }

        public DayOfWeekModel()
        {
            IsSelected = true;
        }
    }
}
