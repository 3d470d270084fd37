/*
 * Bindable list item for an SMS notification: a phone number plus a selection of device events,
 * with display and search text built from how many events are selected.
 */
using GaltaLio.Domain.Device.Events;
using GaltaLio.Domain.Sms;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross.ViewModels;
using System.Linq.Expressions;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    public class SmsNotificationModel : MvxNotifyPropertyChanged, ISmsNotification, IListItem
    {
        private DeviceEventsSelectionList _eventsState = new DeviceEventsSelectionList();
        private string _phoneNumber;

        /// <summary>
        /// The label is followed by the count in parentheses, e.g. three selected events give the
        /// resource label then "(3)".
        /// </summary>
        public string EventsGroupsText => string.Format("{0} ({1})", Resource.SelectedEvents, EventsState.SelectedEventsCount.ToString());

        public string IconResourceName => "MessageAlertOutline";

        public string PhoneNumber { get => _phoneNumber; set => SetProperty(ref _phoneNumber, value); }

        public DeviceEventsSelectionList EventsState
        {
            get => _eventsState;
            set
            {
                SetProperty(ref _eventsState, value);
                // EventsGroupsText is computed, so it needs its own change notification once the
                // list is replaced; without it bound views would keep showing the old count.
                RaisePropertyChanged(() => EventsGroupsText);
            }
        }

        public string ToSearchString()
        {
            return PhoneNumber + ": " + EventsGroupsText;
        }
    }
}
