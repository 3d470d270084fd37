/*
 * Creates WirelessDevice instances from serial numbers, converts them to and from XML and from a
 * text description, and classifies a device as input, output, keypad, detector, remote controller
 * or smart tag.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Domain.WirelessDevices;

namespace GaltaLio.Services
{
    public interface IWirelessDeviceService
    {
        /// <summary>
        /// radioId is optional and null by default. The other optional argument defaults to 0.
        /// </summary>
        WirelessDevice GetDeviceInstance(uint serialNumber, ushort? radioId = null, ushort attitionalOption = 0);

        /// <summary>
        /// Takes a serial number string, returns a device, and passes out the parsed serial and its
        /// length.
        /// </summary>
        WirelessDevice TryGetDevice(string serialNumberString, out uint serial, out int serialLength);

        ICollection<WirelessDevice> ConvertToWirelessDevices(ICollection<XmlWirelessDeviceBase> xmlWirelessDevices);
        
        ICollection<WirelessDevice> ConvertToWirelessDevices(string remoteDevicesInfo);

        ICollection<XmlWirelessDeviceBase> ConvertToXmlWirelessDevices(ICollection<WirelessDevice> wirelessDevices);

        ushort GetOutputFirstEmptyLineNumber();

        bool IsInput(WirelessDevice wirelessDevice);

        bool IsOutput(WirelessDevice wirelessDevice);

        bool IsKeypad(WirelessDevice wirelessDevice);

        bool IsDetector(WirelessDevice wirelessDevice);
        
        bool IsDetectorPircam(WirelessDevice wirelessDevice);
        bool IsRemoteController(WirelessDevice wirelessDevice);

        bool IsSmartTag(WirelessDevice wirelessDevice);

        /// <summary>
        /// Decides detection support from the connection type alone.
        /// </summary>
        bool WirelessDeviceDetectionSupported(ConnectionType connectionType);
    }
}
