using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Models;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Configuration;

using System;
using GaltaLio.Domain.Snap;
using GaltaLio.Domain.SmartDevices;

namespace GaltaLio.Services
{
    /// <summary>
    /// High-level panel operations over the active connection.
    /// </summary>
    public interface IConnectionService
    {
        /// <summary>
        /// dateTime is optional; null leaves the choice of time to the implementation.
        /// </summary>
        void WriteConfiguration(WriteMemoryInputModel inputModel, DateTime? dateTime = null);

        IDevice ReadConfiguration(ReadMemoryInputModel inputModel);

        void UpdateFirmware(FirmwareUpdateInputModel inputModel);

        void RestoreDefaults(WriteMemoryInputModel inputModel);

        KeeloqFrameSBase GetWirelessDeviceSerialNumber(ConnectionInputModel inputModel);

        void RegisterWirelessDevice(ConnectionInputModel inputModel, WirelessDeviceBase wirelessDeviceBase);

        void ReadEventsHistory(ReadHistoryInputModel inputModel);

        /// <summary>
        /// device may be null, in which case the steps depend only on the task type.
        /// </summary>
        ConnectionSteps GetConnectionSteps(ConnectionTaskType configurationType = ConnectionTaskType.ReadConfig, IDevice device = null);

        #region SmartHome 
        ICollection<SectionValue> ReadSmartDeviceData(ReadMemoryInputModel inputModel, uint id, ICollection<int> advancedParams);

        void WriteSmartDeviceData(WriteMemoryInputModel inputModel, ICollection<SectionValue> deviceSections);

        bool WriteSwitchMode(WriteMemoryInputModel inputModel, SnapL_ControlPanelMode newMode, SnapL_DeviceType deviceType);

        SmartDevicesDetectModel WritePairUnpairSmart(WriteMemoryInputModel inputModel, SnapL_ControlPanelMode newMode);

        object RemoveDevices(WriteMemoryInputModel inputModel, ICollection<int> deviceIds, SnapL_DeviceType deviceTypes);

        ICollection<SmartDevice> RefreshSmartDevices(WriteMemoryInputModel inputModel);

        /// <summary>
        /// By default also sends a request to set diagnostic mode; pass false to skip it.
        /// </summary>
        void EndConnection(bool isSetDiagnosticModeRequest = true);

        /// <summary>
        /// Sends the packet and returns a reply of the same packet type.
        /// </summary>
        T SendAnyPacket<T>(ConnectionInputModel inputModel, T packet) where T : SnapPacketBase;

        ICollection<string> WriteSmartHomeConfiguation(SmartHomeConfiguration configuration);

        void TestSmartHomeScene(ConnectionInputModel inputModel, string sceneName, IEnumerable<TclAction> actions);
        #endregion
    }
}
