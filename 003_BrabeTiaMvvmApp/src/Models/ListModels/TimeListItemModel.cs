/*
 * List entry holding a DateTime and a WithSeconds flag, each raising change notification only when
 * set to a different value.
 */
using System;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class TimeListItemModel : ListItemModel
    {
        #region properties

        private DateTime _time;
        public DateTime Time
        {
            get => _time;
            set => SetProperty(ref _time, value);
        }

        private bool _withSeconds;

        public bool WithSeconds
        {
            get => _withSeconds;
            set => SetProperty(ref _withSeconds, value);
        }

        #endregion properties
    }
}
