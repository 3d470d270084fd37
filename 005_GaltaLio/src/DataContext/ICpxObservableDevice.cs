/*
 * Observable device that also carries a settable smart home configuration.
 */
using GaltaLio.Tcl.Domain.Configuration;

namespace GaltaLio.DataContext
{
	public interface ICpxObservableDevice : IObservableDevice
	{
		ISmartHomeConfiguration SmartHomeConfiguration
		{
			get; set;
		}
	}
}
