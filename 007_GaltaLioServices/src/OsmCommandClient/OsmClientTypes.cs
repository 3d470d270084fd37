using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.History;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Tcl;
using GaltaLio.Domain.Snap.Variables;
using GaltaLio.Utils;
using System.Threading;
using GaltaLio.Tcl;
using GaltaLio.Domain.Firmware;
using GaltaLio.Models;
using GaltaLio.Domain.Snap.Packets;
using NLog;

namespace GaltaLio.Services.OsmCommandClient
{
    /// <summary>
    /// One unit attribute as returned by the unit. ValueRaw keeps the full reply, ValueStr the hex
    /// part without "0x", and Value its numeric form.
    /// </summary>
    public class DeviceAttribute
    {
        public DeviceInfo Name { get; set; }
        public string ValueRaw;
        public string ValueStr;
        public uint Value;

        public string Default;

        public bool IsSet;

        public DeviceAttribute(DeviceInfo name)
        {
            Initialize(name);
        }

        /// <summary>
        /// A call with only a name resolves to the single-argument constructor. This overload is
        /// picked only when a default is passed, which marks the attribute as optional for
        /// HasValue.
        /// </summary>
        public DeviceAttribute(DeviceInfo name, string defaultValue = null)
        {
            Initialize(name, defaultValue);
        }

        /// <summary>
        /// This constructor leaves Name unset and IsSet false, so the set lookups by name never
        /// match it.
        /// </summary>
        public DeviceAttribute(string valueRaw)
        {
            ValueRaw = valueRaw;
            SetValueStr(valueRaw);
        }

        void Initialize(DeviceInfo name, string defaultValue = null)
        {
            Name = name;
            ValueRaw = "";
            ValueStr = "";
            Value = 0;
            Default = defaultValue;
        }

        public void SetValue(string text)
        {
            IsSet = true;
            ValueRaw = text;
            // Only the text after the first colon becomes ValueStr, so "X:0x1A" gives ValueStr
            // "1A" and Value 26. With no colon, ValueStr and Value keep their previous contents
            // even though IsSet becomes true.
            var offset = text.IndexOf(":");
            if (offset > -1)
            {
                SetValueStr(text.Substring(offset + 1));
            }
        }

        void SetValueStr(string str)
        {
            ValueStr = str;
            // A leading "0x" is stripped before conversion, so "0x00" and "00" both yield Value 0.
            if (ValueStr.StartsWith("0x"))
                ValueStr = ValueStr.Substring(2);
            try
            {
                Value = Utils.Converters.HexToUInt(ValueStr);
            }
            catch (Exception)
            {
                Value = 0;
            }
        }

        /// <summary>
        /// Attributes without a default count as answered even if never set. Those with a default
        /// count only once the raw reply begins with "ATTRIBUTE", so a missing or differently
        /// shaped reply keeps them pending.
        /// </summary>
        public bool HasValue()
        {
            if (Default == null)
                return true;
            return ValueRaw.StartsWith("ATTRIBUTE");
        }
    }

    /// <summary>
    /// The attributes queried from a unit for one working mode. Lookups are by name and return the
    /// first match, so each name appears once per mode.
    /// </summary>
    public class DeviceAttributesSet
    {
        public List<DeviceAttribute> attributes;

        /// <summary>
        /// SmartRead and SmartWrite need only identity fields, and the OCS modes need only their
        /// own fields. Every other mode starts from the full base list and then adds mode-specific
        /// entries. The OCS entries carry "0x00" defaults so that AllHaveValues waits for their
        /// replies.
        /// </summary>
        public DeviceAttributesSet(OsmClientWorkingMode mode)
        {
            if (mode == OsmClientWorkingMode.SmartRead ||
                mode == OsmClientWorkingMode.SmartWrite)
            {
                attributes = new List<DeviceAttribute>() {
                    new DeviceAttribute(DeviceInfo.ScmdIdProdId),
                    new DeviceAttribute(DeviceInfo.ScmdIdProdVer),
                    new DeviceAttribute(DeviceInfo.ScmdIdSnapSoftModules),
                    new DeviceAttribute(DeviceInfo.ScmdIdSerial),
                };
            }
            else if(mode == OsmClientWorkingMode.WriteViaOcs)
            {
                attributes = new List<DeviceAttribute>()
                {
                    new DeviceAttribute(DeviceInfo.OCS_W, "0x00"),
                };
            }
            else if(mode == OsmClientWorkingMode.FirmwareViaOcs)
            {
                attributes = new List<DeviceAttribute>()
                {
                    new DeviceAttribute(DeviceInfo.DOWNLOAD_MODE),
                    new DeviceAttribute(DeviceInfo.ScmdIdSerial),
                    new DeviceAttribute(DeviceInfo.PHONE_NUMBER),
                    new DeviceAttribute(DeviceInfo.PRODUCTION_DATE)
                };
            }
            else
            {
                attributes = new List<DeviceAttribute>() {
                    new DeviceAttribute(DeviceInfo.ScmdIdProdId),
                    new DeviceAttribute(DeviceInfo.ScmdIdProdVer),
                    new DeviceAttribute(DeviceInfo.ScmdIdSnapSoftModules),
                    new DeviceAttribute(DeviceInfo.DOWNLOAD_MODE),
                    new DeviceAttribute(DeviceInfo.OPERATIONAL_MEMORY),
                    new DeviceAttribute(DeviceInfo.OPERATIONAL_MEMORY_FREE),
                    new DeviceAttribute(DeviceInfo.PHONE_NUMBER),
                    new DeviceAttribute(DeviceInfo.ScmdIdSerial),
                    new DeviceAttribute(DeviceInfo.PRODUCTION_DATE),
                    new DeviceAttribute(DeviceInfo.ScmdIdBootVersion)
                };
                // Read, Write and History each append to the base list. A mode not named here
                // keeps just the base ten attributes.
                if (mode == OsmClientWorkingMode.Read)
                {
                    attributes.AddRange(new List<DeviceAttribute>() {
                        new DeviceAttribute(DeviceInfo.OCS_EX, "0x00"),
                        new DeviceAttribute(DeviceInfo.OCS_EX2, "0x00"),
                        new DeviceAttribute(DeviceInfo.OCS_EX3, "0x00"),
                    });
                }
                if (mode == OsmClientWorkingMode.Write)
                {
                    attributes.Add(
                    new DeviceAttribute(DeviceInfo.OCS_W, "0x00"));
                }
                if (mode == OsmClientWorkingMode.History)
                {
                    attributes.AddRange(new List<DeviceAttribute>
                    {
                        new DeviceAttribute(DeviceInfo.EFIFO_ARCHIVE_SIZE_EX),
                        new DeviceAttribute(DeviceInfo.EFIFO_ARCHIVE_SIZE),
                        new DeviceAttribute(DeviceInfo.EFIFO_ARCHIVE_START_INDEX_EX),
                        new DeviceAttribute(DeviceInfo.EFIFO_ARCHIVE_START_INDEX),
                        new DeviceAttribute(DeviceInfo.EFIFO_ARCHIVE_WRITE_INDEX),
                        new DeviceAttribute(DeviceInfo.ScmdIdEfifoVersion)
                    });
                }
            }
        }

        /// <summary>
        /// Returns null when the name is not in the set, and callers map that to "" or 0.
        /// </summary>
        DeviceAttribute Get(DeviceInfo deviceInfo)
        {
            DeviceAttribute attribute = default;

            try
            {
                attribute = attributes.Find(e => e.Name == deviceInfo);
            }
            catch (Exception)
            {

            }
            return attribute;
        }

        public string GetStr(DeviceInfo deviceInfo)
        {
            var attr = Get(deviceInfo);
            if (attr == null)
                return "";
            return attr.ValueStr;
        }

        /// <summary>
        /// Returns 0 both for an absent attribute and for one whose value failed to parse or was
        /// never set.
        /// </summary>
        public uint Value(DeviceInfo deviceInfo)
        {
            var attr = Get(deviceInfo);
            if (attr == null)
                return 0;
            return attr.Value;
        }

        /// <summary>
        /// Returns false and changes nothing when the set has no attribute with this name, so
        /// replies for unrequested attributes are ignored.
        /// </summary>
        public bool Set(DeviceInfo deviceInfo, string value)
        {
            var attr = Get(deviceInfo);
            bool processed = attr != null;
            if (attr != null)
            {
                attr.SetValue(value);
            }
            return processed;
        }

        /// <summary>
        /// Stops at the first attribute still pending. An empty set counts as complete.
        /// </summary>
        public bool AllHaveValues()
        {
            var allHaveValues = true;
            foreach (var attr in attributes)
            {
                if (!attr.HasValue())
                {
                    allHaveValues = false;
                    break;
                }
            }
            return allHaveValues;
        }

        public int Count => attributes.Count;
    }

    /// <summary>
    /// Options for one write to a unit. The operation stays None until the caller chooses one.
    /// </summary>
    public class DeviceWriteParams
    {
        public ReadWriteOperation operation;
        public string strConnectionName;
        public string strPIN;
        public string strSerialNumberOrPhone;
        public DateTime? dateTimeValue;
        public Boolean writeDateTime;
        public Boolean writeUsers;
        public Boolean writeWirelessDevices;
        public Boolean writeConfiguration;
        public Boolean configurationReReadSkip;

        public DeviceWriteParams()
        {
            operation = ReadWriteOperation.None;
        }
    }

    /// <summary>
    /// Callbacks the client uses to report progress and results. The default constructor fills each
    /// slot with a no-op or a neutral result, so the client can invoke them without null checks.
    /// The lookup callbacks OnGetOsmData, OnGetOsmPassword, OnGetFirmwareUpdateCode and
    /// OnGetServiceCode stay null.
    /// </summary>
    public class OsmClientActions
    {
        public OsmClientActions()
        {
            Alive = () => { };
            UpdateStep = step => { };
            UpdateDeviceSteps = device => { };
            ChangeProgressValue = value => { };
            // The default returns no device, and GetEfifoSyslogPageSize below returns 0.
            OnDeviceAttributes = deviceAttributes => null;
            OnConfigRead = (config, cancelled) => { };
            GetEfifoSyslogPageSize = version => 0;
            OnGetHWModules = modules => { };
            OnGetWirelessDevices = info => { };
            OnGetDevices = info => { };
            OnGetKeyfobs = info => { };
            OnGetKeypads = info => { };
            OnGetTags = info => { };
            OnGetUsers = mvTableData => { };
            OnHistoryInfoReceived = info => { };
            // The default returns false for every history sector.
            OnHistorySectorReceived = historyLogicalSector => false;
            Finished = (cancelled, ex) => { };
            OnGetSmartDevice = sections => { };
            // The default token can never be cancelled.
            CancelToken = new CancellationToken();
            IsWritingConfiguration = e => { };
            OnGetFirmwareUpdateData = () => null;
        }

        /// <summary>
        /// Copies the delegate references, so both instances invoke the same callbacks.
        /// The four lookup callbacks are not copied and stay null.
        /// </summary>
        public OsmClientActions(OsmClientActions actions)
        {
            Alive = actions.Alive;
            UpdateStep = actions.UpdateStep;
            UpdateDeviceSteps = actions.UpdateDeviceSteps;
            ChangeProgressValue = actions.ChangeProgressValue;

            OnDeviceAttributes = actions.OnDeviceAttributes;
            GetEfifoSyslogPageSize = actions.GetEfifoSyslogPageSize;

            OnConfigRead = actions.OnConfigRead;

            OnGetHWModules = actions.OnGetHWModules;

            OnGetWirelessDevices = actions.OnGetWirelessDevices;

            OnGetDevices = actions.OnGetDevices;

            OnGetKeyfobs = actions.OnGetKeyfobs;

            OnGetKeypads = actions.OnGetKeypads;


            OnGetTags = actions.OnGetTags;

            OnGetUsers = actions.OnGetUsers;

            OnHistoryInfoReceived = actions.OnHistoryInfoReceived;

            OnHistorySectorReceived = actions.OnHistorySectorReceived;

            OnGetSmartDevice = actions.OnGetSmartDevice;

            Finished = actions.Finished;

            CancelToken = actions.CancelToken;

            IsWritingConfiguration = actions.IsWritingConfiguration;
            OnGetFirmwareUpdateData = actions.OnGetFirmwareUpdateData;
        }

        public Action Alive { get; set; }

        public Action<UniversalValue> UpdateStep { get; set; }

        public Action<IDevice> UpdateDeviceSteps { get; set; }

        public Action<int> ChangeProgressValue { get; set; }


        public Func<DeviceAttributesSet, IDevice> OnDeviceAttributes { get; set; }
       
        public Func<Exception, OsmDataModel> OnGetOsmData { get; set; }
     
        public Func<string> OnGetOsmPassword { get; set; }

        public Func<string> OnGetFirmwareUpdateCode { get; set; }
        public Func<string> OnGetServiceCode { get; set; }

        /// <summary>
        /// Provides the firmware update data to be sent to the unit
        /// </summary>
        public Func<byte[]> OnGetFirmwareUpdateData { get; set; }

        /// <summary>
        /// Event triggered when configuration is read from unit.
        /// 
        /// bool cancelled = true when reading of configuration was canceled
        /// </summary>
        public Action<byte[], bool> OnConfigRead { get; set; }

        public Func<uint, uint> GetEfifoSyslogPageSize { get; set; }

        public Action<string> OnGetWirelessDevices { get; set; }

        public Action<DevicesSet> OnGetDevices { get; set; }

        public Action<string> OnGetKeyfobs { get; set; }

        public Action<string> OnGetKeypads { get; set; }

        public Action<string> OnGetTags { get; set; }

        public Action<byte[]> OnGetUsers { get; set; }

        public Action<DeviceModules> OnGetHWModules { get; set; }

        public Func<HistoryLogicalSector, bool> OnHistorySectorReceived { get; set; }

        public Action<HistoryInfo> OnHistoryInfoReceived { get; set; }

        /// <summary>
        /// Token used to cancel long running methods like FullReadFromUnit
        /// </summary>
        public CancellationToken CancelToken { get; set; }

        public Action<ICollection<SectionValue>> OnGetSmartDevice { get; set; }

        /// <summary>
        /// Finished invoked at the end of long-running methods  like FullReadFromUnit or FullWriteToUnit
        /// bool cancelled = true when operation is stopped by user, otherwise = false
        /// </summary>
        public Action<bool, Exception> Finished { get; set; }

        /// <summary>
        /// Invoked to report whether configuration is being written
        /// </summary>
        public Action<bool> IsWritingConfiguration { get; set; }
    }
}
