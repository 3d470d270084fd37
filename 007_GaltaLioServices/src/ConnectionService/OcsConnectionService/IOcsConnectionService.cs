/*
 * Declares how to read and write a device's configuration, send firmware to it and unlock it.
 * Every call identifies the device by an OsmDeviceBasicInfo and a connection Guid. The access
 * token is passed as a Func<string> callback, so an implementation can fetch the token at the
 * moment it needs it instead of receiving a fixed string.
 */
using System;
using GaltaLio.Domain;
using GaltaLio.Domain.Device;
using GaltaLio.Models;

namespace GaltaLio.Services.ConnectionService.OcsConnectionService
{
    public interface IOcsConnectionService
    {
        IDevice ReadConfiguration(
            OsmDeviceBasicInfo osmDevice,
            Func<string> getToken,
            Guid connectionId);
        void WriteConfiguration(
            OsmDeviceBasicInfo osmDevice,
            IDevice device,
            Func<string> getToken,
            Guid connectionId);
        void WriteFirmware(
            OsmDeviceBasicInfo osmDevice,
            Func<string> getToken,
            Guid connectionId,
            byte[] firmwareData,
            FirmwarePack firmwarePack);
        bool UnlockDevice(
            OsmDeviceBasicInfo osmDevice,
            Func<string> getToken,
            Guid connectionId,
            string updateFirmwareCode);
    }
}
