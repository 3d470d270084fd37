/*
 * Contract for the app's shared state: a read-only messenger, the observable device with two typed
 * read-only views of it, and three settable device slots.
 */
using GaltaLio.Domain.Device;
using MvvmCross.Plugin.Messenger;

namespace GaltaLio.DataContext
{
	public interface IDataContext
	{
		IMvxMessenger Messenger
		{
			get;
		}

		IObservableDevice ObservableDevice
		{
			get; set;
		}

		ICpxObservableDevice CpxObservableDevice
		{
			get;
		}

		ITransmitterObservableDevice TransmitterObservableDevice
		{
			get;
		}

		IDevice FileContext
		{
			get; set;
		}

		IDevice DeviceContext
		{
			get; set;
		}

		IDevice CurrentContext
		{
			get; set;
		}
	}
}
