/*
 * A view model that builds a timetable group holding a time entry and a days-of-week entry, and
 * exposes all three for binding.
 */
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class TimetableTriggerViewModel : BaseViewModel
    {
        #region Backing Fields

        private GroupListItemModel _timetableGroup;
        private DaysOfWeekListItemModel _daysOfWeekListItem;
        private TimeListItemModel _time;

        #endregion

        #region Properties

        public GroupListItemModel TimetableGroup
        {
            get => _timetableGroup;
            set => SetProperty(ref _timetableGroup, value);
        }

        public DaysOfWeekListItemModel DaysOfWeekListItem
        {
            get => _daysOfWeekListItem;
            set => SetProperty(ref _daysOfWeekListItem, value);
        }

        public TimeListItemModel Time
        {
            get => _time;
            set => SetProperty(ref _time, value);
        }

        #endregion

        public TimetableTriggerViewModel()
        {
            // The constructor writes the backing fields directly, so no change notifications fire
            // during construction.
            _timetableGroup = new GroupListItemModel {Text = Resource.Timetable};

            _daysOfWeekListItem = new DaysOfWeekListItemModel();

            _time = new TimeListItemModel {Text = Resource.Time};

            // Must run after the fields are set, because it reads TimetableGroup and places the
            // other two items into it.
            InitializeGroups();
        }


        private void InitializeGroups()
        {
            // Replaces the group's items with the time entry first and the days of week second,
            // and the group keeps that order.
            TimetableGroup.Items = new System.Collections.Generic.List<ListItemModel>
            {
                _time, _daysOfWeekListItem
            };
        }
    }
}
