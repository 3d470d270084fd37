/*
 * Bindable list item for a transmitter SMS notification: a phone number, a test message with a
 * delay, and the events that trigger it, each paired with its custom message. Display and search
 * text come from the count of selected events.
 */
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross.ViewModels;
using System.Collections.Generic;
using System.Linq.Expressions;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    public class TransmitterSmsNotificationModel : MvxNotifyPropertyChanged, IListItem
    {
        private string _phoneNumber;
        private string _testMessage;
        private IList<SelectedEventModel> _selectedEvents;

        /// <summary>
        /// Pairs one monitoring event with the custom SMS text sent for it.
        /// </summary>
        public class SelectedEventModel
        {
            public MonitoringEventBase Event { get; set; }

            public SmsCustomMessageModel Message { get; set; }
        }

        public TransmitterSmsNotificationModel()
        {
            // Starts with an empty list so EventsGroupsText can read Count before any event is
            // chosen.
            SelectedEvents = new List<SelectedEventModel>();
        }

        public string EventsGroupsText => string.Format("{0} ({1})", Resource.SelectedEvents, SelectedEvents.Count.ToString());

        public string IconResourceName => "MessageAlertOutline";

        public string PhoneNumber
        {
            get => _phoneNumber;
            set
            {
                SetProperty(ref _phoneNumber, value);
            }
        }

        public string TestMessage
        {
            get => _testMessage;
            set
            {
                SetProperty(ref _testMessage, value);
            }
        }

        /// <summary>
        /// Plain auto-property; unlike the other settable members it raises no change notification.
        /// </summary>
        public double TestMessageDelay { get; set; }

        public IList<SelectedEventModel> SelectedEvents
        {
            get => _selectedEvents;
            set
            {
                SetProperty(ref _selectedEvents, value);
                // Refreshes the computed count text whenever the list is swapped for another.
                RaisePropertyChanged(() => EventsGroupsText);
            }
        }

        public string ToSearchString()
        {
            return PhoneNumber + ": " + EventsGroupsText;
        }
    }
}
