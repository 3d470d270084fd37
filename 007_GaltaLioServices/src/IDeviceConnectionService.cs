/*
 * Performs device-level operations, each driven by an input model: writing, reading and restoring
 * configuration, firmware update, wireless device registration and event history reading.
 */
using GaltaLio.Domain;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.History;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Models;
using GaltaLio.Utils;
using GaltaLio.Domain.BaseModel;
using GaltaLio.Tcl.Domain.MultiData;
using GaltaLio.Tcl.Domain.Actions;

namespace GaltaLio.Services
{
    public interface IDeviceConnectionService
    {
        void WriteConfiguration(WriteMemoryInputModel inputModel);
        /// <summary>
        /// Returns ICpxDevice rather than the broader IDevice used elsewhere. RestoreDefaults
        /// reuses the WriteMemoryInputModel taken by WriteConfiguration.
        /// </summary>
        ICpxDevice ReadConfiguration(ReadMemoryInputModel inputModel);
        void FirmwareUpdate(FirmwareUpdateInputModel inputModel);
        void RestoreDefaults(WriteMemoryInputModel inputModel);
        uint GetWirelessDeviceSerialNumber(ConnectionInputModel inputModel);
        /// <summary>
        /// Registration takes both the connection model and the WirelessDeviceBase to register,
        /// whereas reading the serial number needs only the connection model.
        /// </summary>
        void RegisterWirelessDevice(ConnectionInputModel inputModel, WirelessDeviceBase wirelessDeviceBase);
        HistoryResult ReadEventsHistory(ReadHistoryInputModel inputModel);
    }
}
