/*
 * Holds state shared across the app: a messenger, the current observable device and three device
 * slots. The Cpx and Transmitter properties cast ObservableDevice on every read and return null
 * when it does not implement that interface.
 */
using GaltaLio.Domain.Device;
using MvvmCross.Plugin.Messenger;
using GaltaLio.DataContext;

namespace GaltaLio.DataContext
{
	public class DataContext : IDataContext
	{
		/// <summary>
		/// Leaves Messenger null, since it can only be set through the other constructor.
		/// </summary>
		public DataContext()
		{
		}

		public DataContext(IMvxMessenger messenger)
		{
			Messenger = messenger;
		}

		public IMvxMessenger Messenger
		{
			get;
		}

		public IObservableDevice ObservableDevice
		{
			get; set;
		}

		public ICpxObservableDevice CpxObservableDevice
		{
			get { return ObservableDevice as ICpxObservableDevice; }
		}

		public ITransmitterObservableDevice TransmitterObservableDevice
		{
			get { return ObservableDevice as ITransmitterObservableDevice; }
		}

		public IDevice FileContext
		{
			get; set;
		}

		public IDevice DeviceContext
		{
			get; set;
		}

		public IDevice CurrentContext
		{
			get; set;
		}
	}
}
