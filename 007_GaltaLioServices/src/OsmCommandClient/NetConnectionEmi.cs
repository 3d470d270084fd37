/*
 * Simulates a device connection from files instead of a network. Open loads a device folder under
 * MockOsmDevices: a binary config, a key:value attributes text and a hex history text. Send then
 * routes each OSM XML packet to ParsePacket. ParsePacket deserializes it, lets DeviceAction build
 * replies per request (handing sendAnyCommand and sendAnyCommandRaw to the text and hex decoders),
 * and appends the reply XML to the locked response buffer that Read and DataAvailable drain.
 * Commands that add or delete wireless devices or write the memory map set _configChanged, and a
 * closing </xml_al tag or Close then writes the config back through Save after archiving the old
 * file. Open must succeed before Send, since the handlers use the loaded device, maps and history.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Emi;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Outputs;
using GaltaLio.Models.Emi;
using GaltaLio.Utils;
using GaltaLio.Domain.Device.CpxDevice;
using NLog;
using GaltaLio.Domain.Inputs;


namespace GaltaLio.Services.OsmCommandClient
{
    public class NetConnectionEmi : INetConnection
    {
        /// <summary>
        /// Device files live in MockOsmDevices/&lt;DeviceType&gt;&lt;SerialNumber&gt;/, joined with
        /// Path.Combine, under the three file names below.
        /// </summary>
        private const string _devicesFolder = "MockOsmDevices";
        private const string _configFile = "config.emi";
        private const string _attributesFile = "attributes.txt";
        private const string _efifoFile = "efifo.txt";

        /// <summary>
        /// Set by LoadConfig; a non-null value is all that Connected and CanSend report.
        /// </summary>
        private GaltaLio.Domain.Device.IDevice _device;
        /// <summary>
        /// Maps detector line id to wireless serial number, as _remotes does for remote
        /// controllers; both are filled from the loaded config and edited by the CP* text commands.
        /// </summary>
        private Dictionary<short, uint> _detectors;
        private Dictionary<uint, uint> _remotes;
        /// <summary>
        /// Serialized configuration bytes served to raw reads and overwritten by raw writes; a
        /// write can grow it up to its end address, and a decoded write truncates it to the
        /// header's pool end.
        /// </summary>
        private byte[] _memoryMap;
        private Dictionary<int, DeviceAttribute> _attributes;
        /// <summary>
        /// History image for addresses [_efifoStart, _efifoEnd), whose bounds come from attributes
        /// 27 and 28; index 0 holds the byte at address _efifoStart.
        /// </summary>
        private byte[] _efifo;
        private uint _efifoStart;
        private uint _efifoEnd;
        /// <summary>
        /// Set by every successful edit of detectors, keyfobs or memory map; Save writes only while
        /// it is true and clears it afterwards.
        /// </summary>
        private bool _configChanged;

        /// <summary>
        /// Sequence number for outgoing response packets, advanced once per incoming packet, not
        /// per message.
        /// </summary>
        private int _packetSq;
        private OsmDeviceConnection _gprs;
        /// <summary>
        /// Pending reply bytes, appended by ParsePacket and consumed by Read, both under a lock on
        /// this object.
        /// </summary>
        private readonly Buffer _responseBuffer;
        private readonly IEmiService _emiService;
        private readonly IFileService _fileService;
        private readonly IDeviceService _deviceService;
        private readonly IMemoryMapService _memoryMapService;
        private readonly IWirelessDeviceService _wirelessDeviceService;
        private readonly ICryptographyService _cryptographyService;
        private readonly IUserService _userService;
        private readonly NLog.Logger _logger;

        /// <summary>
        /// Builds the services it needs itself, with a null data context and some null
        /// dependencies; only file access comes from the caller. All state starts empty, so
        /// Connected and DataAvailable are false until Open loads a device and a packet is
        /// answered.
        /// </summary>
        public NetConnectionEmi(IFileService fileService)
        {
            _fileService = fileService;
            IDataContext dataContext = null;
            CrcService crcService = new CrcService();
            BinarySerializeService binarySerializeService = new BinarySerializeService();
            _wirelessDeviceService = new WirelessDeviceService(dataContext);
            _cryptographyService = new CryptographyService();
            _userService = new UserService(dataContext, crcService, _cryptographyService);
            _memoryMapService = new MemoryMapService(binarySerializeService, _cryptographyService, new CrcService());
            _emiService = new EmiService(_memoryMapService, null, new CryptographyService(), _wirelessDeviceService, new SmartDeviceService(null), _userService, crcService);
            _deviceService = new DeviceService(_wirelessDeviceService, _memoryMapService, binarySerializeService, null);
            _logger = LogManager.GetCurrentClassLogger();
            _device = null;
            _configChanged = false;
            _packetSq = 0;
            _responseBuffer = new Buffer();
            _responseBuffer.Content = new byte[0];
            _efifo = new byte[0];
            _efifoStart = 0;
            _efifoEnd = 0;
        }

        /// <summary>
        /// Loads in a fixed order: the config first (device, memory map, wireless lists), then the
        /// attributes, whose keys 27 and 28 give the history bounds that LoadEfifo needs. A missing
        /// file, missing key or bad config is caught and thrown again, so the caller gets the same
        /// exception object.
        /// </summary>
        public void Open(OsmDeviceConnection gprs)
        {
            bool success = false;
            _gprs = gprs;
            Exception ex = null;
            try
            {
                // stage 1: open folder 
                string devicePath = gprs.DeviceType.ToString() + gprs.SerialNumber;
                LoadConfig(devicePath, _configFile);
                // stage 2: open files
                _configChanged = false;
                _attributes = LoadAttributes(devicePath, _attributesFile);
                // A KeyNotFoundException here, when key 27 or 28 is absent, aborts Open through
                // the catch below.
                _efifoStart = _attributes[27].Value;
                _efifoEnd = _attributes[28].Value;
                _efifo = LoadEfifo(devicePath, _efifoFile, _efifoStart, _efifoEnd);
                // stage 3:
                success = true;
            }
            catch (Exception exc)
            {
                ex = exc;
            }

            if (!success)
                throw ex;
        }

        /// <summary>
        /// Deserializes the .emi bytes into an EmiConfig, creates the device from it with installer
        /// authorization, and serializes the device config into the raw memory map used by raw
        /// reads. The detector and keyfob dictionaries are filled only for an ICpxDevice; for any
        /// other device they stay empty, so GetDetectors and GetKeyfobs report EEMPTY.
        /// </summary>
        private void LoadConfig(string devicePath, string configFile)
        {
            _logger.Info("Opening " + devicePath + @"/config.emi");

            string configFilePath = Path.Combine(_devicesFolder, devicePath, configFile);
            byte[] bytes = _fileService.LoadBinaryFile(configFilePath);
            EmiConfig emiConfig = _emiService.Deserialize(bytes);
            _device = _deviceService.CreateNewDevice(emiConfig, AuthorizationType.Installer, false);
            _memoryMap = _memoryMapService.Serialize(_device.Config);
            _detectors = new Dictionary<short, uint>();
            _remotes = new Dictionary<uint, uint>();
            if (_device is ICpxDevice)
            {
                foreach (WirelessInput wdi in (_device as ICpxDevice).WirelessInputs)
                {
                    // Dictionary.Add throws on a repeated input id, which makes Open fail.
                    _detectors.Add(wdi.Id, wdi.WirelessDevice.SerialNumber);
                }

                foreach (RemoteController rc in (_device as ICpxDevice).RemoteControllers)
                {
                    _remotes.Add(rc.Id, rc.WirelessDevice.SerialNumber);
                }
            }
        }

        /// <summary>
        /// Parses key:value lines, dropping everything from '#' on. A line counts only when it
        /// splits into exactly two parts, so lines without a colon or with a second colon are
        /// ignored; negative keys are dropped and a repeated key keeps its last value. Trim removes
        /// the '\r' left by splitting on '\n'. Example: "27: 1000 # start" stores key 27 built from
        /// the text "1000".
        /// </summary>
        private Dictionary<int, DeviceAttribute> LoadAttributes(string devicePath, string attributesFile)
        {
            Dictionary<int, DeviceAttribute> res = new Dictionary<int, DeviceAttribute>();

            _logger.Log(LogLevel.Info, "Opening " + devicePath + @"/" + attributesFile);

            string attributesFilePath = Path.Combine(_devicesFolder, devicePath, attributesFile);
            string[] strings = _fileService.LoadTextFile(attributesFilePath).Split('\n');
            foreach (string s in strings)
            {
                // remove comment
                int idx = s.IndexOf('#');
                string[] item = ((idx == -1) ? s : s.Substring(0, idx)).Split(':');
                if (item.Count() == 2)
                {
                    int key = -1;
                    int.TryParse(item[0], out key);
                    DeviceAttribute Attr = new DeviceAttribute(item[1].Trim());
                    if (key >= 0)
                    {
                        res[key] = Attr;
                    }
                }
            }

            return res;
        }

        /// <summary>
        /// Builds the history image for [minAddr, maxAddr), prefilled with 0xFF so addresses no
        /// line covers read as 0xFF. Each data line is a 22-character header followed by hex
        /// payload; characters at index 6-13 hold the begin address and 14-21 the end address, both
        /// in hex. A line is accepted only when its range lies inside the image and the payload has
        /// exactly two hex digits per byte. Example: begin 00000104, end 00000108, minAddr 0x100
        /// needs 8 payload digits and fills res[4..7].
        /// </summary>
        private byte[] LoadEfifo(string devicePath, string efifoFile, uint minAddr, uint maxAddr)
        {
            byte[] res = new byte[maxAddr - minAddr];

            for (int i = 0; i < res.Length; i++)
            {
                res[i] = 0xFF;
            }

            _logger.Log(LogLevel.Info, "Opening " + devicePath + @"/" + efifoFile);

            string efifoFilePath = Path.Combine(_devicesFolder, devicePath, efifoFile);
            string[] strings = _fileService.LoadTextFile(efifoFilePath).Split('\n');
            int cnt = 0;
            bool success = true;
            foreach (string s in strings)
            {
                cnt++;

                // remove comment
                int idx = s.IndexOf('#');
                string allItems = ((idx == -1) ? s.Trim() : s.Substring(0, idx).Trim());

                // Lines of 22 characters or fewer after trimming (blank, comment-only, or a header
                // without payload) are skipped without error.
                if (allItems.Length > 22)
                {
                    success = false;

                    uint eiBegin = 0;
                    uint eiEnd = 0;
                    try
                    {
                        eiBegin = uint.Parse(allItems.Substring(6, 8), System.Globalization.NumberStyles.HexNumber);
                        eiEnd = uint.Parse(allItems.Substring(14, 8), System.Globalization.NumberStyles.HexNumber);
                        if (eiBegin >= minAddr && eiEnd > eiBegin && eiEnd <= maxAddr && allItems.Length - 22 == (eiEnd - eiBegin) * 2)
                        {
                            byte[] bytes = Utils.Converters.HexToByteArray(allItems.Substring(22));
                            if (bytes.Length == eiEnd - eiBegin)
                            {
                                Array.Copy(bytes, 0, res, eiBegin - minAddr, eiEnd - eiBegin);
                                success = true;
                            }
                        }
                    }
                    catch (Exception) { } // skip all exceptions

                    // The first bad line stops loading: bytes from earlier lines stay in the
                    // image, later lines are ignored, and Open still succeeds.
                    if (!success)
                    {
                        _logger.Error(String.Format("Error in history file {0} at line {1}", efifoFile, cnt));
                        break;
                    }
                }
            }

            return res;
        }

        /// <summary>
        /// Both depend only on whether a device has been loaded; there is no socket state.
        /// </summary>
        public bool CanSend => Connected;

        public bool Connected => (_device != null);

        /// <summary>
        /// Takes the opening tag as the text up to the first '&gt;' or, when a space comes earlier,
        /// up to that space. Example: "&lt;packet sq=1&gt;" gives "&lt;packet" and
        /// "&lt;/xml_al&gt;" gives "&lt;/xml_al". Text with no '&gt;', text starting with '&gt;',
        /// and any other tag are ignored.
        /// </summary>
        public void Send(string data)
        {
            int ep = data.IndexOf(">");
            int ep2 = data.IndexOf(" ");
            if (ep2 >= 0 && ep > ep2) ep = ep2;
            if (ep > 0)
            {
                string tag = data.Substring(0, ep);
                switch (tag)
                {
                    case "<?xml":
                    case "<packet":
                        {
                            ParsePacket(data);
                            break;
                        }

                    // The session's closing tag triggers Save, which writes only when something
                    // changed.
                    case "</xml_al":
                        {
                            Save();
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Builds one response packet per incoming packet, so all its replies share one sq. For
        /// each incoming message it replaces the message list with that message's replies and
        /// appends the serialized XML to the buffer; a message without replies still appends a
        /// packet with an empty list.
        /// </summary>
        private void ParsePacket(string data)
        {
            OsmPacket packet = Deserialize(data);

            // count and rep stay 1; only sq differs between responses.
            OsmPacket response = new OsmPacket { sq = _packetSq++, id = "CS", count = 1, rep = 1 };

            foreach (OsmMessage msg in packet.MessageList)
            {
                response.MessageList = DeviceAction(msg);
                string str = response.ToXML();
                // The lock keeps a concurrent Read from seeing a half-built buffer; the array is
                // replaced, not resized. Each character is stored as its low 8 bits, which equals
                // the text for ASCII replies.
                lock (_responseBuffer)
                {
                    int s = _responseBuffer.Content.Length;
                    byte[] newBuf = new byte[s + str.Length];
                    for (int i = 0; i < s; i++)
                    {
                        newBuf[i] = _responseBuffer.Content[i];
                    }
                    for (int i = 0; i < str.Length; i++)
                    {
                        newBuf[s + i] = (byte)str[i];
                    }
                    _responseBuffer.Content = newBuf;
                }
            }
        }

        /// <summary>
        /// Maps one request to zero or more replies, each echoing the request's Sq. Unknown
        /// commands, and decoders returning null, yield an empty list.
        /// </summary>
        private List<OsmMessage> DeviceAction(OsmMessage request)
        {
            List<OsmMessage> res = new List<OsmMessage>();
            OsmMessage resp = null;

            switch (request.Command)
            {
                // Reports one fixed CPX TCP connector in WORKING state with all counters at zero.
                case "getConnectorsState":
                    resp = new OsmMessage
                    { Sq = request.Sq, Command = "connectorsState", Connectors = new List<OsmConnector>() };
                    resp.Connectors.Add(new OsmConnector
                    {
                        name = "CPX",
                        type = "TCP",
                        state = "WORKING",
                        messagesIn = 0,
                        messagesOut = 0,
                        bytesIn = 0,
                        bytesOut = 0,
                        connectionCount = 0,
                        errorCount = 0
                    }
                    );
                    break;
                // queryDevices yields two messages: the device entry built from the connection's
                // type and serial number, then a message with empty Type and Sn.
                case "queryDevices":
                    resp = new OsmMessage
                    {
                        Sq = request.Sq,
                        Command = "deviceEntry",
                        Schema = _gprs.DeviceType.ToString(),
                        Type = _gprs.DeviceType.ToString().ToLower(),
                        Sn = _gprs.SerialNumber,
                        Ac = "",
                        Phone = "",
                        Key = "",
                        Src = "CPX",
                        ConnectTime = DateTime.Now.ToString("yyy-MM-dd HH:mm:ss"),
                        Cipher = "AES"
                    };
                    res.Add(resp);
                    resp = new OsmMessage
                    { Sq = request.Sq, Type = "", Sn = "" };

                    break;
                case "getDeviceRecvBufferSize":
                    resp = new OsmMessage
                    { Sq = request.Sq, Command = "deviceRecvBufferSize", Size = "512" };
                    break;
                // editDevice is acknowledged with an empty command and changes no state.
                case "editDevice":
                    resp = new OsmMessage
                    { Sq = request.Sq, Command = "" };
                    break;
                case "sendAnyCommand":
                    resp = DecodeAnyCommand(request);
                    break;
                case "sendAnyCommandRaw":
                    resp = DecodeAnyCommandRaw(request);
                    break;
            }

            if (resp != null)
            {
                res.Add(resp);
            }

            return res;
        }

        /// <summary>
        /// Formats detectors as comma-separated id:serial pairs using the wireless serial
        /// formatter, or EEMPTY when there are none. Save feeds this text, prefixed with
        /// CPGETDETECTORS:, back into ConvertToWirelessDevices. Example: one detector with id 3
        /// gives "3:" followed by its formatted serial.
        /// </summary>
        private string GetDetectors()
        {
            string res;
            if (_detectors.Count > 0)
            {
                List<string> li = new List<string>();
                foreach (var item in _detectors)
                {
                    string s = item.Key.ToString() + ":" + Functions.WirelessDeviceSerialNumberToString(item.Value);
                    li.Add(s);
                }
                res = string.Join(",", li);
            }
            else
            {
                res = "EEMPTY";
            }

            return res;
        }

        /// <summary>
        /// Same format as GetDetectors, for remote controllers; Save reuses it with a CPGETKEYFOBS:
        /// prefix.
        /// </summary>
        private string GetKeyfobs()
        {
            string res;

            if (_remotes.Count > 0)
            {
                List<string> li = new List<string>();
                foreach (var item in _remotes)
                {
                    string s = item.Key.ToString() + ":" + Functions.WirelessDeviceSerialNumberToString(item.Value);
                    li.Add(s);
                }
                res = string.Join(",", li);
            }
            else
            {
                res = "EEMPTY";
            }

            return res;
        }

        /// <summary>
        /// Splits the command at the first '=' into name and parameter, runs the matching query or
        /// edit, and answers with NAME:result in SendAnyCommandResult. Example: "CPDELKEYFOBS=ALL"
        /// gives name CPDELKEYFOBS and parameter ALL; "CPGETDETECTORS" gives an empty parameter.
        /// When the name is unknown or the case leaves result empty, no reply message is produced.
        /// </summary>
        private OsmMessage DecodeAnyCommand(OsmMessage msg)
        {
            OsmMessage resp = null;

            string cmd = msg.DeviceCommand;
            string str = cmd;
            string param = "";
            string result = "";
            int position = cmd.IndexOf("=");

            if (position == -1)
                str = cmd;
            else
            {
                str = cmd.Substring(0, position);
                param = cmd.Substring(position + 1);
            }

            switch (str)
            {
                // Returns the raw attribute text, e.g. ATTRIBUTE(27):<raw>; an unknown key leaves
                // result empty, so the request gets no reply.
                case "GETATTRIBUTE":
                    {
                        int attrKey = -1;
                        int.TryParse(param, out attrKey);
                        if ((attrKey >= 0) && _attributes.ContainsKey(attrKey))
                            result = String.Format("ATTRIBUTE({0}):{1}", attrKey, _attributes[attrKey].ValueRaw);
                    }
                    break;
                case "CPGETUSERS":
                    {
                        result = str + ":" + "NOTALLOWED";
                        break;
                    }
                case "CPGETDETECTORS":
                    {
                        result = str + ":" + GetDetectors();
                        break;
                    }
                case "CPGETKEYFOBS":
                    {
                        result = str + ":" + GetKeyfobs();
                        break;
                    }
                // Only ALL is accepted and clears the whole list; on a device that is not an
                // ICpxDevice nothing is produced and no reply is sent.
                case "CPDELDETECTORS":
                    {
                        if (_device is ICpxDevice)
                        {
                            string res = "EFORMAT";
                            if (param == "ALL")
                            {
                                _detectors = new Dictionary<short, uint>();
                                _configChanged = true;
                                res = "EOK";
                            }
                            result = str + ":" + res;
                        }
                        break;
                    }
                // The parameter is id:serial and the reply echoes it. A serial that converts to 0
                // or fails to convert gives EFORMAT; an id already present makes Dictionary.Add
                // throw, and the exception leaves Send.
                case "CPADDDETECTOR":
                    {
                        string res = "EFORMAT";
                        var par = ParseWirelessInfo(param);
                        if ((par != null) && (par[0] >= 0) && (par[1] > 0))
                        {
                            _detectors.Add((short)par[0], par[1]);
                            _configChanged = true;
                            res = "EOK";
                        }
                        result = str + ":" + param + ":" + res;
                        break;
                    }
                // Unlike CPDELDETECTORS this runs for any device type; a parameter other than ALL
                // is answered with E... and changes nothing.
                case "CPDELKEYFOBS":
                    {
                        string res = "E...";
                        if (param == "ALL")
                        {
                            _remotes = new Dictionary<uint, uint>();
                            _configChanged = true;
                            res = "EOK";
                        }
                        result = str + ":" + res;
                        break;
                    }
                // Same rules as CPADDDETECTOR, applied to the remote controller list.
                case "CPADDKEYFOB":
                    {
                        string res = "E...";
                        var par = ParseWirelessInfo(param);
                        if ((par != null) && (par[0] >= 0) && (par[1] > 0))
                        {
                            _remotes.Add(par[0], par[1]);
                            _configChanged = true;
                            res = "EOK";
                        }
                        result = str + ":" + param + ":" + res;
                        break;
                    }
            }

            if (result != "")
                resp = new OsmMessage
                {
                    Sq = msg.Sq,
                    Src = "CPX",
                    Command = "",
                    SendAnyCommandResult = result,
                    Status = "SEND"
                };

            return resp;
        }

        /// <summary>
        /// Handles hex commands parsed by OsmMessage.GetAnyCommand: bits of item.command pick the
        /// actions, and iBegin and iEnd give the byte range [addr1, addr2). Every reply echoes the
        /// first 22 characters of the command text, followed by hex data for reads. The read,
        /// history and write blocks run in that order and each overwrites resp, so with several
        /// bits set the last matching block's reply is sent, and a read in the same command sees
        /// the map before the write. A zero command, or a read whose range check fails, gives no
        /// reply.
        /// </summary>
        private OsmMessage DecodeAnyCommandRaw(OsmMessage msg)
        {
            OsmMessage resp = null;

            string cmd = msg.DeviceCommand;

            OsmHexCommand item = OsmMessage.GetAnyCommand(msg.DeviceCommand);

            if (item.command > 0)
            {
                uint addr1;
                uint addr2;
                addr1 = item.iBegin;
                addr2 = item.iEnd;

                if ((item.command & 0x08) > 0)
                {
                    // The range must lie inside the current map. Example: iBegin 0x10 and iEnd
                    // 0x20 return 16 bytes as 32 hex digits after the header.
                    if ((addr1 >= 0) && (addr1 < _memoryMap.Length) && (addr2 <= _memoryMap.Length) && (addr1 < addr2))
                    {   // get memorymap
                        string result = cmd.Substring(0, 22) + Utils.Converters.ToHexString(_memoryMap, (int)addr1, (int)(addr2 - addr1));
                        resp = new OsmMessage
                        {
                            Sq = msg.Sq,
                            Src = "CPX",
                            Command = "",
                            SendAnyCommandResult = result,
                            Status = "SEND"
                        };
                    }
                }

                if ((item.command & 0x10) > 0)
                {   // get history
                    string result = "";
                    // Addresses are absolute and the image index is addr1 - _efifoStart. An
                    // out-of-range request still gets a reply, with an empty result, unlike the
                    // memory map read.
                    if ((addr1 >= _efifoStart) && (addr1 < _efifoEnd) && ((addr2 > addr1) && (addr2 <= _efifoEnd)))
                    {
                        result = cmd.Substring(0, 22) + Utils.Converters.ToHexString(_efifo, (int)(addr1 - _efifoStart), (int)(addr2 - addr1));
                    }
                    resp = new OsmMessage
                    {
                        Sq = msg.Sq,
                        Src = "CPX",
                        Command = "",
                        SendAnyCommandResult = result,
                        Status = "SEND"
                    };
                }

                // Writes are limited to addresses below 32768. The map is grown to addr2 with zero
                // bytes when needed, and item.bytes must hold at least addr2 - addr1 bytes or
                // Array.Copy throws.
                if (((item.command & 0x01) > 0) && (addr1 < 32768) && (addr2 < 32768) && (addr1 < addr2))
                {
                    bool emrFormat = ((item.command & 4) > 0);
                    // write memorymap
                    if (addr2 > _memoryMap.Length)
                    {
                        byte[] newMemoryMap = new byte[addr2];
                        Array.Copy(_memoryMap, 0, newMemoryMap, 0, _memoryMap.Length);
                        _memoryMap = newMemoryMap;
                    }
                    Array.Copy(item.bytes, 0, _memoryMap, addr1, addr2 - addr1);
                    _configChanged = true;
                    // With bit 4 set, the whole map is decoded with the connection's serial number
                    // (0 when it is not numeric), the decoded bytes overwrite the start of the
                    // map, the map is cut to the header's PoolAddressEnd, and the result replaces
                    // _device.Config. Without this bit only _memoryMap changes, not
                    // _device.Config, which is what Save serializes.
                    if (emrFormat)
                    {
                        uint serial;
                        uint.TryParse(_gprs.SerialNumber, out serial);
                        byte[] mm = _cryptographyService.DecodeMemoryMap(_memoryMap, serial);
                        Array.Copy(mm, _memoryMap, mm.Length);
                        ConfigHeader ch = new ConfigHeader();
                        ch.Deserialize(_memoryMap);
                        uint len = ch.PoolAddressEnd;
                        // Only shrinks; a map shorter than PoolAddressEnd keeps its length.
                        if (_memoryMap.Length > len)
                        {
                            byte[] newMemoryMap = new byte[len];
                            Array.Copy(_memoryMap, 0, newMemoryMap, 0, len);
                            _memoryMap = newMemoryMap;
                        }
                        _device.Config = _memoryMapService.Deserialize(_memoryMap, false, 0);
                    }

                    string result = cmd.Substring(0, 22);
                    resp = new OsmMessage
                    {
                        Sq = msg.Sq,
                        Src = "CPX",
                        Command = "",
                        SendAnyCommandResult = result,
                        Status = "SEND"
                    };
                }
            }

            return resp;
        }

        /// <summary>
        /// Splits at the first ':' and returns {id, serial}. A non-numeric id becomes 0, and a
        /// serial that converts to 0 or throws gives null. Without a ':' it returns {0, 0}, which
        /// callers reject because the serial is not above 0.
        /// </summary>
        private uint[] ParseWirelessInfo(string info)
        {
            uint[] par = new uint[2];
            var strr = info.Split(new[] { ':' }, 2);
            if (strr.Count() == 2)
            {
                try
                {
                    uint.TryParse(strr[0], out par[0]);
                    par[1] = Functions.StringToWirelessDeviceSerialNumber(strr[1]);
                    if (par[1] == 0)
                        par = null;
                }
                catch
                {
                    par = null;
                }
            }
            return par;
        }

        /// <summary>
        /// Returns null when the text does not deserialize as an OsmPacket; the error itself is
        /// discarded.
        /// </summary>
        private OsmPacket Deserialize(string xmlData)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(OsmPacket));
            OsmPacket vs = null;
            using (StringReader reader1 = new StringReader(xmlData))
            {
                try
                {
                    vs = serializer.Deserialize(reader1) as OsmPacket;
                }
                catch (Exception)
                {
                }
            }

            return vs;
        }

        /// <summary>
        /// True while queued reply bytes remain to be read.
        /// </summary>
        public bool DataAvailable => (_responseBuffer.Content.Length != 0);

        /// <summary>
        /// No total length exists for the queued replies; callers poll DataAvailable and call Read
        /// instead.
        /// </summary>
        public long Length { get { throw new NotSupportedException(); } }

        /// <summary>
        /// Copies up to length bytes from the front of the queue into buffer at start and removes
        /// them. Example: 3000 queued bytes with length 2048 return 2048 and leave 952. Returns 0
        /// at once when the queue is empty, so OsmResponseParser, which treats 0 as a lost
        /// connection, calls it only after DataAvailable.
        /// </summary>
        public int Read(byte[] buffer, int start, int length)
        {
            int res = 0;
            lock (_responseBuffer)
            {
                if (_responseBuffer.Content.Length != 0)
                {
                    res = _responseBuffer.Content.Length;
                    if (res > length) res = length;
                    for (int i = 0; i < res; i++)
                    {
                        buffer[start + i] = _responseBuffer.Content[i];
                    }

                    _responseBuffer.Content = _responseBuffer.Content.Skip(res).ToArray();
                }
            }

            return res;
        }

        /// <summary>
        /// Rebuilds the wireless device list from the edited detector and keyfob dictionaries plus
        /// the device's wireless outputs and smart tags, and serializes it with the device config,
        /// users and smart devices into .emi bytes. Then it moves the current config.emi to
        /// archived/&lt;timestamp&gt;-config.emi and writes the new bytes at the original path. It
        /// expects an ICpxDevice and an existing archived folder; File.Move throws without the
        /// folder or when the archive name already exists.
        /// </summary>
        private void Save()
        {
            if (_configChanged)
            {
                var arrList = _wirelessDeviceService.ConvertToWirelessDevices("CPGETDETECTORS:" +GetDetectors ()).ToList();
                var arrKeyfobs = _wirelessDeviceService.ConvertToWirelessDevices("CPGETKEYFOBS:" + GetKeyfobs()).ToList();
                List<WirelessDevice> wd = arrList;
                wd.AddRange(arrKeyfobs);
                List<WirelessDevice> arrOutputs = ((_device as ICpxDevice).WirelessOutputs.Select(e => e.WirelessDevice)).ToList();
                wd.AddRange(arrOutputs);
                List<WirelessDevice> arrSmartTags = ((_device as ICpxDevice).SmartTags.Select(e => e.WirelessDevice)).ToList();
                wd.AddRange(arrSmartTags);

                EmiConfigInputModel model = new EmiConfigInputModel
                {
                    Firmware = String.Empty,
                    SerialNumber = String.Empty,
                    Type = _device.Type.ToString(),
                    Config = _device.Config,
                    Users = (_device as ICpxDevice)?.Users,
                    WirelessDevices = wd,
                    SmartDevices = (_device as ICpxDevice)?.SmartDevices,
                };

                byte[] bytes = _emiService.Serialize(model);

                string devicePath = _gprs.DeviceType.ToString() + _gprs.SerialNumber;
                string configFile = _configFile;
                string archivedConfigFile = DateTime.Now.ToString("yyyMMdd-HHmmss") + "-config.emi";

                string sourceConfigFilePath = Path.Combine(_devicesFolder, devicePath, configFile);
                string targetConfigFilePath = Path.Combine(_devicesFolder, devicePath, "archived", archivedConfigFile);

                File.Move(sourceConfigFilePath, targetConfigFilePath);
                _logger.Log(LogLevel.Info, "Archived " + targetConfigFilePath + @"/" + configFile);

                _fileService.SaveBinaryFile(sourceConfigFilePath, bytes);
                _logger.Log(LogLevel.Info, "Saving " + devicePath + @"/" + configFile);

                _configChanged = false;
            }
        }

        /// <summary>
        /// Writes pending edits; when nothing changed, no file is touched.
        /// </summary>
        public void Close()
        {
            if (_configChanged)
                Save();
        }
    }
}
