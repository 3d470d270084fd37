using System;
using System.Collections.Generic;
using System.Threading;
using GaltaLio.Domain;
using GaltaLio.Interfaces;
using GaltaLio.Domain.Snap;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.History;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Models;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Tcl.Domain.MultiData;

namespace GaltaLio.Services
{
    /// <summary>
    /// Members returning bool report success as a value. The void members give callers no result,
    /// so failures reach them only as exceptions. Ids do not share one integer type across the API.
    /// Removal calls take byte: RemoveRemoteDevice, RemoveDetector, RemoveSiren and RemoveSmartTag.
    /// Reads take int or uint: GetRemoteDevice(int), GetWirelessDevice(uint), GetSiren(int) and
    /// GetSmartTag(uint). Cast when passing an id from one call to another. The documented ranges
    /// 40 to 47, 50 to 77, 100 to 103 and 0 to 9 all fit in a byte. OpenConnection's
    /// closePortBeforeOpen defaults to true. Pass false explicitly to keep the port as it is.
    /// GetDeviceData and GetDeviceSmartAdvancedData report serial through an out parameter, so it
    /// is assigned on every normal return. GetDeviceData's mode is a nullable int that defaults to
    /// null.
    /// </summary>
    public interface ISnapService
    {
        /// <summary>
        /// Opens connection by serial port
        /// </summary>
        /// <param name="serialPort">Adapter for serial port</param>
        /// <param name="token">cancellation token</param>
        /// <param name="feedback">connection feedback</param>
        void OpenConnection(
            ISerialPortAdapter serialPort, 
            CancellationToken token, 
            ConnectionFeedbackModel feedback,
            bool closePortBeforeOpen = true
        );
        /// <summary>
        /// Closes the connection
        /// </summary>
        void CloseConnection();
        /// <summary>
        /// Gets sent across connection whenever diagnostic mode is chosen
        /// </summary>
        void SetDiagnosticModeRequest();
        /// <summary>
        /// Gets sent across connection whenever programming mode is chosen
        /// </summary>
        void SetProgrammingModeRequest();
        /// <summary>
        /// Verify connection code validity
        /// </summary>
        /// <param name="code">a five digit NORM or MGR password</param>
        /// <returns>an authorization type if successful</returns>
        AuthorizationType CheckCode(string code);
        /// <summary>
        /// Gets DeviceBasicInfo from the panel
        /// </summary>
        /// <returns>The device basic information</returns>
        DeviceBasicInfo GetDeviceBasicInfo();
        /// <summary>
        /// Gets device type from the panel
        /// </summary>
        /// <returns>The device type</returns>
        DeviceType GetDeviceType();
        /// <summary>
        /// Gets IDevice from the panel
        /// </summary>
        /// <returns>The device</returns>
        IDevice GetDevice();
        /// <summary>
        /// Gets device information about connected device.
        /// Firmware full version with letters.
        /// </summary>
        /// <param name="deviceInfo">Which part of device information needed.</param>
        /// <returns>DeviceInfo.FIRMWARE returns full firmware version.</returns>
        string GetDeviceInfo(DeviceInfo deviceInfo);
        /// <summary>
        /// Gets currently supported device modules
        /// </summary>
        DeviceModules GetDeviceModules();
        /// <summary>
        /// Gets config from the panel
        /// </summary>
        /// <param name="code">password</param>
        /// <param name="deviceType">the device from which to read</param>
        /// <returns>The device config</returns>
        Config GetConfig(string code, DeviceType deviceType);
        /// <summary>
        /// Sends the device configuration to the device
        /// </summary>
        /// <param name="deviceConfig">The device configuration</param>
        /// <param name="deviceProperties">Device type and firmware info</param>
        /// <param name="isDefaultsRestoral">Whether or not to allow replacing the firmware with the one in lookup table</param>
        void SendConfig(Config deviceConfig, DeviceProperties deviceProperties, bool isDefaultsRestoral = false);
        /// <summary>
        /// Updates the device configuration with the devide-side configuration of a provided group
        /// </summary>
        /// <param name="config">The config to be updated</param>
        /// <param name="groupPart">The group of params to use when updating</param>
        /// <param name="updateWith">The config with newer parameter values from group provided</param>
        void UpdateConfigPart(Config config, ParamGroup groupPart, Config updateWith);
        /// <summary>
        /// Reads history pages from the panel
        /// </summary>
        /// <param name="code">password</param>
        /// <param name="device">the device from which to read</param>
        /// <param name="historyInputModel">print data from download and sector to read data</param>
        void ReadHistoryPages(string code, DeviceType device, ReadHistoryInputModel historyInputModel);
        /// <summary>
        /// Resets the panel
        /// </summary>
        void ResetDevice();
        /// <summary>
        /// Verify firmware code validity
        /// </summary>
        /// <param name="code">a four digit firmware update code</param>
        /// <returns>true if successful</returns>
        bool CheckFirmwareCode(string code);
        /// <summary>
        /// Sends the firmware file to the panel
        /// </summary>
        /// <param name="firmwareData">firmware file bytes</param>
        /// <returns>true if successful</returns>
        bool SendFirmware(byte[] firmwareData);
        /// <summary>
        /// Swaps current firmware with new firmware
        /// </summary>
        /// <returns>true if successful</returns>
        bool SwapFirmware();
        /// <summary>
        /// Returns firmware update reference key
        /// </summary>
        string GetFirmwareReferenceKey();
        /// <summary>
        /// Checks if firmware was accepted by panel
        /// </summary>
        bool CheckFirmwareWasAccepted();
        /// <summary>
        /// Enables panel packages reading
        /// </summary>
        /// <returns>true if successful</returns>
        bool StartListening();
        /// <summary>
        /// Disables panel packages reading
        /// </summary>
        /// <returns>true if successful</returns>
        bool StopListening();
        /// <summary>
        /// Listens for a single data package with three-time retry
        /// </summary>
        KeeloqFrameSBase ListenWirelessDevice();
        /// <summary>
        /// Removes a wireless remote controller
        /// </summary>
        /// <param name="id">a value from 40 to 47</param>
        /// <returns>true if successful</returns>
        bool RemoveRemoteDevice(byte id);
        /// <summary>
        /// Removes all wireless remote controllers
        /// </summary>
        /// <returns>true if successful</returns>
        bool RemoveAllRemoteDevices();
        /// <summary>
        /// Reads all wireless remote controllers serial numbers
        /// </summary>
        /// <returns>list of serial numbers</returns>
        ICollection<int> GetRemoteDeviceIds();
        /// <summary>
        /// Adds a remote controller
        /// </summary>
        /// <param name="wirelessDeviceBase">serial number, button states</param>
        /// <returns>true if successful</returns>
        bool AddRemoteDevice(WirelessDeviceBase wirelessDeviceBase);
        /// <summary>
        /// Reads an existing remote controller by id
        /// </summary>
        /// <param name="id">a value from 40 to 47</param>
        WirelessDeviceBase GetRemoteDevice(int id);
        /// <summary>
        /// Marked Obsolete, so each call gives a compiler warning. The message points callers to
        /// GetRemoteDevice, which reads one controller by id.
        /// </summary>
        [Obsolete("Należy użyć GetRemoteDevice")]
        /// <summary>
        /// Reads remote controllers config
        /// </summary>
        /// <returns>a list of serial number and button states</returns>
        ICollection<WirelessDeviceBase> GetAllRemoteDevices();
        /// <summary>
        /// Removes a wireless device
        /// </summary>
        /// <param name="id">a value from 50 to 77</param>
        void RemoveDetector(byte id);
        /// <summary>
        /// Removes all wireless devices
        /// </summary>
        void RemoveAllWirelessDevices();
        /// <summary>
        /// Reads all wireless devices serial numbers
        /// </summary>
        /// <returns>list of serial numbers</returns>
        ICollection<uint> GetWirelessDevicesIds();
        /// <summary>
        /// Adds a wireless device
        /// </summary>
        /// <param name="wirelessDeviceBase">serial number, serial mode, parameter set</param>
        void AddWirelessDevice(WirelessDeviceBase wirelessDeviceBase);
        /// <summary>
        /// Reads a wireless device by id
        /// </summary>
        /// <param name="id">a value from 50 to 77</param>
        WirelessDeviceBase GetWirelessDevice(uint id);
        /// <summary>
        /// Marked Obsolete in the same way. The message points callers to GetWirelessDevice, which
        /// reads one wireless device by id.
        /// </summary>
        [Obsolete("Należy użyć GetWirelessDevice")]
        /// <summary>
        /// Reads wireless devices config
        /// </summary>
        /// <returns>a list of wireless devices</returns>
        ICollection<WirelessDeviceBase> GetAllWirelessDevices();
        /// <summary>
        /// Removes all users
        /// </summary>
        /// <param name="code">password</param>
        void RemoveAllUsers(string code);
        /// <summary>
        /// Removes a user
        /// </summary>
        /// <param name="code">password</param>
        /// <param name="userNumber">user index</param>
        void RemoveUser(string code, byte userNumber);
        /// <summary>
        /// Adds a user
        /// </summary>
        /// <param name="code">password</param>
        /// <param name="user">user to add</param>
        void AddUser(string code, User user);
        /// <summary>
        /// Adds users to the panel
        /// </summary>
        /// <param name="userData">users</param>
        void AddUsers(byte[] userData);
        /// <summary>
        /// Reads users in their raw form
        /// </summary>
        /// <returns>raw user data</returns>
        ICollection<byte> GetUsersData();
        /// <summary>
        /// Reads users from the panel
        /// </summary>
        /// <param name="code">password</param>
        /// <returns>a list of users</returns>
        ICollection<IUser> GetUsersNewCommands(string code);
        /// <summary>
        /// Reads user indices
        /// </summary>
        /// <returns>a list of user indices</returns>
        ICollection<byte> GetUserIds();
        /// <summary>
        /// Gets a user by id
        /// </summary>
        /// <param name="code">password</param>
        /// <param name="id">user index</param>
        /// <returns>requested user</returns>
        User GetUser(string code, byte id);
        /// <summary>
        /// Removes a siren
        /// </summary>
        /// <param name="id">a value from 100 to 103</param>
        void RemoveSiren(byte id);
        /// <summary>
        /// Removes all sirens
        /// </summary>
        void RemoveAllSirens();
        /// <summary>
        /// Reads all wireless sirens serial numbers
        /// </summary>
        /// <returns>list of serial numbers</returns>
        ICollection<int> GetSirenIds();
        /// <summary>
        /// Adds a wireless siren
        /// </summary>
        /// <param name="wirelessDeviceBase">serial number + priority</param>
        void AddSiren(WirelessDeviceBase wirelessDeviceBase);
        /// <summary>
        /// Reads a wireless siren by id
        /// </summary>
        /// <param name="id">a value from 100 to 103</param>
        WirelessDeviceBase GetSiren(int id);
        /// <summary>
        /// Removes a smart tag
        /// </summary>
        /// <param name="id">a value from 0 to 9</param>
        void RemoveSmartTag(byte id);
        /// <summary>
        /// Removes all smart tags
        /// </summary>
        void RemoveAllSmartTags();
        /// <summary>
        /// Reads all smart tags serial numbers
        /// </summary>
        /// <returns>list of serial numbers</returns>
        ICollection<uint> GetSmartTagIds();
        /// <summary>
        /// Adds a smart tag
        /// </summary>
        /// <param name="wirelessDeviceBase">serial number + assignment</param>
        void AddSmartTag(WirelessDeviceBase wirelessDeviceBase);
        /// <summary>
        /// Reads a smart tag by id
        /// </summary>
        /// <param name="id">a value from 0 to 9</param>
        WirelessDeviceBase GetSmartTag(uint id);
        /// <summary>
        /// Sets panel time
        /// </summary>
        /// <param name="dateTime">local time</param>
        void SetTime(DateTime dateTime);
        /// <summary>
        /// Gets a list of devices, ids
        /// </summary>
        /// <param name="type">the device type to list ids of - zone, keypad, output,...</param>
        /// <param name="packetCommunicator">prepare socket connection, make packet, process packet, set param values according to packet</param>
        /// <returns>a list of requested ids</returns>
        ICollection<uint> GetDevicesIds(SnapL_DeviceType type, Func<SnapPacket_LL, SnapPacket_LL> packetCommunicator);
        /// <summary>
        /// Gets a device's data by id
        /// </summary>
        /// <param name="id">the device type to list data of - zone, keypad, output,...</param>
        /// <returns>the data as a list of sections</returns>
        ICollection<SectionValue> GetDeviceData(uint id, out uint serial, int? mode = null);
        /// <summary>
        /// Gets a SMART device's advanced data by id
        /// </summary>
        /// <param name="id">device ordinal number</param>
        /// <param name="valuesIds">list of value numbers to request</param>
        /// <returns>the data as a list of sections</returns>
        ICollection<SectionValue> GetDeviceSmartAdvancedData(uint id, ICollection<int> valuesIds, out uint serial);
        /// <summary>
        /// Deletes all 'devices' of defined type
        /// </summary>
        void RemoveDevices(SnapL_DeviceType group);
        /// <summary>
        /// Gets snap packet needed to send new wireless zone configuration
        /// </summary>
        /// <param name="id">device ordinal number</param>
        /// <returns>packet with all needed configuration sent to device</returns>
        SnapPacket_LW GetWritePacketForWirelessInput(IWirelessInput device, int id);
        /// <summary>
        /// Gets snap packet needed to send new wireless output configuration
        /// </summary>
        /// <param name="id">device ordinal number</param>
        /// <returns>packet with all needed configuration sent to device</returns>
        SnapPacket_LW GetWritePacketForWirelessOutput(ICpxWirelessOutput device, int id);
        /// <summary>
        /// Gets snap packet needed to send new smart tag configuration
        /// </summary>
        /// <param name="id">device ordinal number</param>
        /// <returns>packet with all needed configuration sent to device</returns>
        SnapPacket_LW GetWritePacketForSmartTag(ISmartTag device, int id);
        /// <summary>
        /// Gets snap packet needed to send new remote controller configuration
        /// </summary>
        /// <param name="id">device ordinal number</param>
        /// <returns>packet with all needed configuration sent to device</returns>
        SnapPacket_LW GetWritePacketForRemoteController(IRemoteController device, int id);
        /// <summary>
        /// Unlike the other write-packet builders, this takes raw sections rather than a device
        /// object. ISmartDeviceService.GetWriteSections and GetWriteSectionsAdvanced return exactly
        /// this collection type.
        /// </summary>
        SnapPacket_LW GetWritePacketForSmartDevice(ICollection<SectionValue> deviceSections);
        /// <summary>
        /// Takes both a mode and a device type, so a switch always names the device group it
        /// applies to.
        /// </summary>
        void SwitchMode(SnapL_ControlPanelMode mode, SnapL_DeviceType deviceType);
        /// <summary>
        /// Both read-packet converters yield sections plus an out serial. This one accepts an LR
        /// packet and the next one an LC packet.
        /// </summary>
        ICollection<SectionValue> GetSectionsFromReadPacket(SnapPacket_LR packet, uint id, out uint serial);
        ICollection<SectionValue> GetSectionsFromReadPacketC(SnapPacket_LC packet, uint id, out uint serial);
        /// <summary>
        /// id is int here, while GetSectionsFromReadPacket and GetDeviceData take id as uint. Cast
        /// when sending back sections that were read earlier.
        /// </summary>
        SnapPacket_LW GetWritePacketFromSections(ICollection<SectionValue> sections, int readIndex);

        /// <summary>
        /// The result has the same packet type as the argument, inferred from it. T must derive
        /// from SnapPacketBase.
        /// </summary>
        T SendAndRecievePacket<T>(T packet)
            where T : SnapPacketBase;

        /// <summary>
        /// errorsCaught is an out parameter, so it is set on every normal return, including when
        /// the count is zero.
        /// </summary>
        T SendAndRecievePacket<T>(T packet, out int errorsCaught)
            where T : SnapPacketBase;

        /// <summary>
        /// Same as above, with an explicit read timeout as a TimeSpan.
        /// </summary>
        T SendAndRecievePacket<T>(T packet, TimeSpan readTimeout, out int errorsCaught)
            where T : SnapPacketBase;

        /// <summary>
        /// Accepts the SnapPacket_LW that every GetWritePacketFor builder and
        /// GetWritePacketFromSections returns. Build the packet first, then pass it here.
        /// </summary>
        void WriteDeviceSnapL(SnapPacket_LW writePacket);

        /// <summary>
        /// Checks L result
        /// </summary>
        void CheckSnapLPacketResult(SnapPacket_L packet);

        /// <summary>
        /// Tries to detect a smart device
        /// </summary>
        /// <param name="id">Device ID</param>
        SnapPacket_Lr DetectSmartDevice(int id = 0);

        /// <summary>
        /// Resetuje globalny token bazowy
        /// </summary>
        void ResetCancellationToken();

        /// <summary>
        /// Wysyła dane do panelu.
        /// </summary>
        /// <param name="index">Indeks sektora do zapisu</param>
        /// <param name="data">Dane do zapisu</param>
        /// <returns>Wartość mówiąca o tym czy zapis się udał</returns>
        bool WriteSector(byte index, byte[] data);

        /// <summary>
        /// Pobiera dane z sektora MultiData.
        /// </summary>
        /// <param name="index">Indeks sektora do odczytu.</param>
        /// <returns>Dane pobrane z sektora w formie tablicy bajtów</returns>
        byte[] ReadSector(byte index);
        /// <summary>
        /// Usuwa dane z sektora
        /// </summary>
        /// <param name="index">Index sektora</param>
        /// <returns>Czy się udało</returns>
        bool ClearSector(byte index);
        /// <summary>
        /// Usuwa dane ze wszystkich sektorów multidata
        /// </summary>
        /// <returns>Czy się udało</returns>
        bool ClearAllSectors();
        /// <summary>
        /// Uruchamia scenę
        /// </summary>
        /// <param name="sceneName">Nazwa sceny do uruchomienia</param>
        /// <returns>Czy się udało</returns>
        bool RunScene(string sceneName);
        /// <summary>
        /// Pobiera informację o sektorach MultiData
        /// </summary>
        MultiDataInfo GetSectorsInfo();
    }
}
