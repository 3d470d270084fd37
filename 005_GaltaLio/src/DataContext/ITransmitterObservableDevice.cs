/*
 * Observable device that adds bindable lists of phone numbers, message texts and SMS test
 * notifications.
 */
using System.Collections.ObjectModel;
using GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter;

namespace GaltaLio.DataContext
{
	public interface ITransmitterObservableDevice : IObservableDevice
	{
		ObservableCollection<string> PhoneNumbers
		{
			get; set;
		}

		ObservableCollection<string> Messages
		{
			get; set;
		}

		ObservableCollection<TransmitterEventSmsNotification> SmsTestMessages
		{
			get; set;
		}
	}
}
