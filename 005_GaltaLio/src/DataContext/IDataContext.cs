using GaltaLio.Domain.Device;

namespace GaltaLio.DataContext
{
	public interface IDataContext
	{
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
