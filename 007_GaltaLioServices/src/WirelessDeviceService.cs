/*
 * Creates wireless device objects from serial numbers, XML records and text answers to device
 * commands, and converts devices back to XML. The constructor collects every type marked with
 * WirelessDeviceAttribute. GetDeviceInstance instantiates these types in turn and returns the
 * first one whose serial range contains the given serial. New devices get a radio id from a
 * counter that starts at 20 and is kept for the life of the service. The counter is moved past any
 * sync value already used on the context's observable device. The remaining methods classify
 * devices by type and find free wireless output lines.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using GaltaLio.DataContext;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Domain.WirelessDevices.Detectors;
using GaltaLio.Domain.WirelessDevices.Keypads;
using GaltaLio.Domain.WirelessDevices.MagneticContacts;
using GaltaLio.Domain.WirelessDevices.MotionDetectors;
using GaltaLio.Domain.WirelessDevices.RemoteControllers;
using GaltaLio.Domain.WirelessDevices.RemoteControllers.Models;
using GaltaLio.Domain.WirelessDevices.Sirens;
using GaltaLio.Domain.WirelessDevices.Sirens.Models;
using GaltaLio.Resources;
using GaltaLio.Utils;
using NLog;
using GaltaLio.Domain.WirelessDevices.SmartTags;
using GaltaLio.Domain.Connection;

namespace GaltaLio.Services
{
    public class WirelessDeviceService : IWirelessDeviceService
    {
        #region Fields

        private const ushort MinRadioIdValue = 20;
        private const ushort MaxRadioIdValue = 255;

        private readonly IDataContext _context;

        /// <summary>
        /// Radio id counter that only ever increases. It is shared by all calls on this service
        /// instance.
        /// </summary>
        private ushort currentRadioId;
        /// <summary>
        /// Filled once in the constructor, with inherited attributes included. Assembly.GetTypes
        /// has no guaranteed order, so if two types' serial ranges overlap, whichever type comes
        /// first wins.
        /// </summary>
        private readonly ICollection<Type> WirelessDeviceTypes;

        private readonly Logger _logger;

        #endregion

        #region ctor

        public WirelessDeviceService(IDataContext context)
        {
            _context = context;
            currentRadioId = MinRadioIdValue;
            WirelessDeviceTypes = new List<Type>();

            foreach (var t in Assembly.GetAssembly(typeof(WirelessDeviceAttribute)).GetTypes())
            {
                if (t.GetCustomAttributes(typeof(WirelessDeviceAttribute), true).Length > 0)
                {
                    WirelessDeviceTypes.Add(t);
                }
            }

            _logger = LogManager.GetCurrentClassLogger();
        }

        #endregion

        #region public methods

        /// <summary>
        /// Each candidate type is created just to read its serial range, so each type needs a
        /// public parameterless constructor. Sync is set to radioId when one is given, and callers
        /// that pass 0 get 0. Without radioId, Sync comes from GetNextRadioId. Resync takes the
        /// extra option value. Returns null when no range contains the serial.
        /// </summary>
        public WirelessDevice GetDeviceInstance(UInt32 serialNumber, ushort? radioId = null, ushort attitionalOption = 0)
        {
            foreach (var objType in WirelessDeviceTypes)
            {
                var device = (WirelessDevice)Activator.CreateInstance(objType);
                var minSerial = device.SerialNumberMin;
                var maxSerial = device.SerialNumberMax;

                if (serialNumber >= minSerial && serialNumber <= maxSerial)
                {
                    device.KeeloqCounter.Sync = radioId != null ? radioId.GetValueOrDefault() : GetNextRadioId(device);
                    device.KeeloqCounter.Resync = attitionalOption;
                    device.SerialNumber = serialNumber;
                    return device;
                }
            }

            return null;
        }

        /// <summary>
        /// Strings of 0 or 1 characters give null, with serial 0 and length 9. Strings of up to 7
        /// characters are first padded on the right with zeros to 7 and parsed as hex, so "1A2"
        /// becomes 0x1A20000. If that finds no device, strings of up to 9 characters are padded to
        /// 9 and parsed as decimal, so "123" becomes 123000000. The serial output holds the last
        /// parsed value. A failed parse leaves it at 0 and skips the lookup.
        /// </summary>
        public WirelessDevice TryGetDevice(string serialNumberString, out uint serial, out int serialLength)
        {
            WirelessDevice device =  null;
            serialLength = 9;
            serial = 0;

            if (serialNumberString.Length > 1)
            {
                if (serialNumberString.Length <= 7) // first try 7-digit serial number
                {
                    UInt32.TryParse(serialNumberString + new string('0', 7 - serialNumberString.Length),
                        NumberStyles.HexNumber,
                        CultureInfo.InvariantCulture,
                        out serial);

                    if (serial > 0)
                    {
                        // Passing default leaves radioId null, so a found device is given a free
                        // radio id.
                        device = GetDeviceInstance(serial, default, 0);

                        if (device != null)
                            serialLength = 7;
                    }
                }

                if (device == null && serialNumberString.Length <= 9) // then try 9-digit serial number
                {
                    // Reset because the hex attempt may have left a nonzero value.
                    serial = 0;
                    UInt32.TryParse(serialNumberString + new string('0', 9 - serialNumberString.Length),
                        NumberStyles.Integer,
                        CultureInfo.InvariantCulture,
                        out serial);

                    if (serial > 0)
                    {
                        device = GetDeviceInstance(serial, default, 0);
                        
                        if (device != null)
                            serialLength = 9;
                    }
                }
            }


            return device;
        }

        /// <summary>
        /// Radio id 0 is passed, and the counter is then taken from the XML record. SyncCounter
        /// holds Resync in its upper 16 bits and Sync in its lower 16, so 0x00050014 gives Resync 5
        /// and Sync 20. Each capability interface copies its field from the XML record, cast to the
        /// XML type that carries that field. Serials that match no type are dropped without a log
        /// entry.
        /// </summary>
        public ICollection<WirelessDevice> ConvertToWirelessDevices(ICollection<XmlWirelessDeviceBase> xmlWirelessDevices)
        {
            var result = new List<WirelessDevice>();

            foreach (var xmlDevice in xmlWirelessDevices)
            {
                var device = GetDeviceInstance(xmlDevice.SerialNumber, 0, 0);

                if (device != null)
                {
                    device.SerialNumber = xmlDevice.SerialNumber;
                    device.Number = xmlDevice.LineNumber;
                    device.KeeloqCounter = new KeeloqCounter()
                    {
                        Resync = (ushort)((xmlDevice.SyncCounter & 0xffff0000) >> 16),
                        Sync = (ushort)(xmlDevice.SyncCounter & 0x0000ffff)
                    };

                    if (device is IDetectorWithLED)
                        (device as IDetectorWithLED).SignalAlarmWithLED = (xmlDevice as XmlWirelessDevice868).SignalAlarmWithLED;

                    if (device is IDetectorWithFrequentAlarms)
                        (device as IDetectorWithFrequentAlarms).VeryFrequentAlarms = (xmlDevice as XmlWirelessDevice868).VeryFrequentAlarms;

                    if (device is IDetectorWithExternalWired)
                        (device as IDetectorWithExternalWired).ExternalWiredDetector = (xmlDevice as XmlWirelessDevice868).ExternalWiredDetector;

                    if (device is IRemoteWithExtraButtons)
                        (device as IRemoteWithExtraButtons).ExtraButtonsFunctions = (xmlDevice as XmlRc30Device).ExtraButtonsFunctions;

                    if (device is ISirenWithEmergencyButtons)
                        (device as ISirenWithEmergencyButtons).EmergencyButtons = (xmlDevice as XmlBm8000c3wDevice).EmergencyButtons;

                    result.Add(device);
                }
            }

            return result;
        }

        /// <summary>
        /// Everything after the first ':' is used, which must not be at index 0, with trailing ';'
        /// removed. The text "EEMPTY" means no devices. Entries are separated by commas, and each
        /// one is number:serial with an optional :resync. A number or resync that does not parse
        /// becomes 0. Entries with fewer than 2 fields, a zero serial or no matching type are
        /// logged as warnings and skipped.
        /// </summary>
        public ICollection<WirelessDevice> ConvertToWirelessDevices(string wirelessDevicesAnswerCmd)
        {
            var result = new List<WirelessDevice>();

            var idx = wirelessDevicesAnswerCmd.IndexOf(":");
            if (
                idx > 0
                )
            {
                var wdevicescsv = wirelessDevicesAnswerCmd.Substring(idx + 1).TrimEnd(';');

                if (wdevicescsv != "EEMPTY")
                {
                    var wdevices = wdevicescsv.Split(',');

                    foreach (var wdevice in wdevices)
                    {
                        string problem = null;

                        var fields = wdevice.Split(':');

                        var fieldsCount = fields.Count();
                        if (
                            fieldsCount < 2
                            )
                        {
                            problem = "too little arguments";
                        }
                        else
                        {
                            var serial = Functions.StringToWirelessDeviceSerialNumber(fields[1]);

                            if (serial == 0)
                            {
                                problem = "unknown serial";
                            }
                            else
                            {
                                WirelessDevice device = GetDeviceInstance(serial, 0, 0);

                                if
                                (
                                    device == null
                                )
                                {
                                    problem = "unknown device";
                                }
                                else
                                {
                                    device.SerialNumber = serial;
                                    uint number = 0;
                                    uint.TryParse(fields[0], out number);
                                    device.Number = number;

                                    if (fieldsCount > 2)
                                    {
                                        ushort sync = 0;
                                        ushort.TryParse(fields[2], out sync);
                                        device.KeeloqCounter.Resync = sync;
                                    }

                                    result.Add(device);
                                }
                            }
                        }

                        if (problem != null)
                        {
                            _logger.Warn("ConvertToWirelessDevices: \"" + wdevice + "\" : " + problem);
                        }
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// A null collection gives an empty list, and null entries are skipped.
        /// </summary>
        public ICollection<XmlWirelessDeviceBase> ConvertToXmlWirelessDevices(ICollection<WirelessDevice> wirelessDevices)
        {
            if (wirelessDevices == null)
                return new List<XmlWirelessDeviceBase>();

            return wirelessDevices.Where(e => e != null).Select(e => e.GetXmlWirelessDevice()).ToList();
        }

        /// <summary>
        /// Returns the lowest wireless output line from 0 to Counts.WirelessOutputs - 1 not used by
        /// an existing output. It throws when every line is taken.
        /// </summary>
        public ushort GetOutputFirstEmptyLineNumber()
        {
            var ids = Enumerable.Range(0, _context.ObservableDevice.Counts.WirelessOutputs)
                 .Except(_context.ObservableDevice.WirelessOutputs.Select(e => (int)e.Id));
            if (ids.Any())
            {
                return (ushort)ids.First();
            }

            throw new MissingFieldException(Resource.AllWirelessOutputsAreOccupied);
        }

        public bool IsInput(WirelessDevice wirelessDevice)
        {
            return wirelessDevice is Detector
                || wirelessDevice is Keypad
                || wirelessDevice is MagneticContact
                || wirelessDevice is MotionDetector;
        }

        public bool IsOutput(WirelessDevice wirelessDevice)
        {
            return wirelessDevice is Siren;
        }

        /// <summary>
        /// Unlike IsInput, keypads are not counted as detectors here.
        /// </summary>
        public bool IsDetector(WirelessDevice wirelessDevice)
        {
            return wirelessDevice is Detector
                || wirelessDevice is MagneticContact
                || wirelessDevice is MotionDetector;
        }
       
        public bool IsDetectorPircam(WirelessDevice wirelessDevice)
        {
            return wirelessDevice is MotionDetectorPircam;
        }
        
        public bool IsKeypad(WirelessDevice wirelessDevice)
        {
            return wirelessDevice is Keypad;
        }

        public bool IsRemoteController(WirelessDevice wirelessDevice)
        {
            return wirelessDevice is GaltaLio.Domain.WirelessDevices.RemoteControllers.RemoteController;
        }

        public bool IsSmartTag(WirelessDevice wirelessDevice)
        {
            return wirelessDevice is SmartTag;
        }
        #endregion

        #region Private methods

        /// <summary>
        /// Devices with an Undefined radio type get 0 and leave the counter unchanged. Otherwise
        /// the counter is advanced until no wireless input, output or remote controller uses it as
        /// Sync. For example, if 20 and 21 are taken this returns 22. The returned id is not
        /// consumed, so a second call before that device is added returns the same value.
        /// </summary>
        private ushort GetNextRadioId(WirelessDevice wirelessDevice)
        {
            if (wirelessDevice.RadioType == RadioType.Undefined)
                return 0;

            while (!IsCorrectRadioId())
            {
                currentRadioId++;
            }
            return currentRadioId;
        }

        /// <summary>
        /// With no observable device, every id is accepted. A null collection counts as having no
        /// conflicting device.
        /// </summary>
        private bool IsCorrectRadioId()
        {
            if (_context.ObservableDevice == null)
                return true;

            var hasInput = _context.ObservableDevice.WirelessInputs != null ? _context.ObservableDevice.WirelessInputs.Count(e => e.WirelessDevice.KeeloqCounter.Sync == currentRadioId) > 0 : false;
            var hasOutput = _context.ObservableDevice.WirelessOutputs != null ? _context.ObservableDevice.WirelessOutputs.Count(e => e.WirelessDevice.KeeloqCounter.Sync == currentRadioId) > 0 : false;
            var hasRemote = _context.ObservableDevice.RemoteControllers != null ? _context.ObservableDevice.RemoteControllers.Count(e => e.WirelessDevice.KeeloqCounter.Sync == currentRadioId) > 0 : false;
            return !(hasInput || hasOutput || hasRemote);
        }

        /// <summary>
        /// Only the NoteCNXSerialPort connection type turns detection off.
        /// </summary>
        public bool WirelessDeviceDetectionSupported(ConnectionType connectionType)
        {
            var result = true;

            if (connectionType == ConnectionType.NoteCNXSerialPort)
                result = false;

            return result;
        }
        #endregion
    }
}
