/*
 * Builds a list item that holds the seven weekdays, each made by ToItemModel. SelectDaysOfWeek
 * then sets every day's flag from a collection of TclDayOfWeek values.
 */
using System.Collections.Generic;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.Resources;
using GaltaLio.Tcl.Domain.Events.Types;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class DaysOfWeekListItemModel : ListItemModel
    {
        public ICollection<DayOfWeekModel> DaysOfWeek { get; private set; }

        public DaysOfWeekListItemModel()
        {
            Text = Resource.DaysOfWeek;
            InitializeDaysOfWeekCollection();
        }

        public void SelectDaysOfWeek(ICollection<TclDayOfWeek> daysOfWeek)
        {
            // Every entry is overwritten, so a day missing from the collection is deselected and
            // an empty collection clears them all. Each DayOfWeek is converted with ToTclDayOfWeek
            // before the lookup.
            foreach (var daysOfWeekModel in DaysOfWeek)
            {
                daysOfWeekModel.IsSelected = daysOfWeek.Contains(daysOfWeekModel.DayOfWeek.ToTclDayOfWeek());
            }
        }

        private void InitializeDaysOfWeekCollection()
        {
            // The order of this list sets the order of the days, from Monday to Sunday.
            DaysOfWeek = new List<DayOfWeekModel>
            {
                TclDayOfWeek.Monday.ToItemModel(), TclDayOfWeek.Tuesday.ToItemModel(),
                TclDayOfWeek.Wednesday.ToItemModel(), TclDayOfWeek.Thursday.ToItemModel(),
                TclDayOfWeek.Friday.ToItemModel(), TclDayOfWeek.Saturday.ToItemModel(),
                TclDayOfWeek.Sunday.ToItemModel()
            };
        }
    }
}
