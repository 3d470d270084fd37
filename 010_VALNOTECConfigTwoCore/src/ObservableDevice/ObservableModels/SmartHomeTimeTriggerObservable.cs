/*
 * Bindable time-based trigger made of a set of weekdays and a time of day. It also exposes
 * ready-to-show text for both.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using GaltaLio.Tcl.Domain.Events.Types;
using GaltaLio.Utils;

using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    public class SmartHomeTimeTriggerObservable : MvxNotifyPropertyChanged
    {
        #region Backing Data

        private ICollection<TclDayOfWeek> _daysOfWeek;
        private DateTime _time;

        #endregion // Backing Data

        #region Properties

        public ICollection<TclDayOfWeek> DaysOfWeek
        {
            get { return _daysOfWeek; }
            set { SetProperty(ref _daysOfWeek, value); }
        }

        public DateTime Time
        {
            get { return _time; }
            set { SetProperty(ref _time, value); }
        }

        /// <summary>
        /// Joins each day's enum description with single spaces; DaysOfWeek must be set before this
        /// is read, because Select on null throws.
        /// </summary>
        public string DaysText => string.Join(" ", DaysOfWeek.Select(d => d.EnumDescriptionToString()));

        /// <summary>
        /// 24-hour format, so 7:05 PM reads "19:05".
        /// </summary>
        public string TimeText => Time.ToString("HH:mm");

        #endregion // Properties
    }
}
