using GaltaLio.Domain.Device;
using GaltaLio.DataContext;

namespace GaltaLio.DataContext
{
	public class DataContext : IDataContext
	{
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
