/*
 * Wraps a domain device in an editable observable counterpart chosen by its runtime type, passing
 * the monitoring event groups model along.
 */
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Device;
using GaltaLio.DataContext;

namespace VALNOTEC.Config.Two.Core.ObservableDevice
{
    public static class ObservableDeviceFactory
    {
        /// <summary>
        /// Создает новый объект типа IObservableDevice
        /// </summary> 
        /// <param name="device">Объект безопасности</param>
        public static IObservableDevice Create(IDevice device, GaltaLio.Models.MonitoringEventGroupsModel monitoringEventGroups)
        {
            IObservableDevice observableDevice = null;

            // ICpxDevice is tested first, so a device that implements both interfaces gets the CPX
            // wrapper; a device matching neither leaves the result null.
            if (device is ICpxDevice cpxDevice)
            {
                observableDevice = new CpxObservableDevice(cpxDevice, monitoringEventGroups);
            }
            else if (device is ITransmitterDevice transmitter)
            {
                observableDevice = new TransmitterObservableDevice(transmitter, monitoringEventGroups);
            }

            return observableDevice;
        }
    }
}
