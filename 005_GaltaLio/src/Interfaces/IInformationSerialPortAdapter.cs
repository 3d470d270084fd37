namespace GaltaLio.Interfaces
{
	/// <summary>
	/// The panel's information port (monitoring), a second serial port beside the configuration port.
	/// </summary>
	public interface IInformationSerialPortAdapter : ISerialPortAdapter
	{
	}
}
