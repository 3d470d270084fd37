/*
 * Converts between an EMI byte file and an EmiConfig. Serialize builds a header, an extra-data
 * block and an AES-256-encoded memory map from an input model, and Deserialize reads them back in
 * the same order. On disk the file is a four-byte size, the header, the extra-data block, a CRC32
 * over those first Size bytes, and then the encoded map to the end. The extra-data block holds
 * length-prefixed encrypted users, an XML device configuration and an optional JSON configuration.
 * Bytes rebuilt from the header (a zero int plus the serialized header) feed user encoding, user
 * decoding and the extra-data size calculation, so both directions depend on the header
 * serializing the same way each time.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi;
using GaltaLio.Domain.Emi.Json;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Domain.WirelessDevices.RemoteControllers.Models;
using GaltaLio.Exceptions;
using GaltaLio.Factories;
using GaltaLio.Models.Emi;
using GaltaLio.Utils;
using GaltaLio.Utils.BinaryReadersWriters;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using NLog;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;

namespace GaltaLio.Services
{
    /// <summary>
    /// Holds no state apart from AllowUnsupportedDevices; each call builds its own streams,
    /// serializers and attribute overrides.
    /// </summary>
    public class EmiService : IEmiService
    {
        /// <summary>
        /// Passed to DeviceFactory.GetBlankDevice when users are deserialized; the constructor sets
        /// it to false until a caller changes it.
        /// </summary>
        public bool AllowUnsupportedDevices { get; set; }

        private readonly IMemoryMapService _memoryMapService;
        private readonly IApplicationService _applicationService;
        /// <summary>
        /// Supplies every encoding used here: AES-256 for the memory map, AES-128 for the XML and
        /// JSON blocks, and separate encode/decode calls for users.
        /// </summary>
        private readonly ICryptographyService _cryptographyService;
        private readonly ICrcService _crcService;
        private readonly IWirelessDeviceService _wirelessDeviceService;
        private readonly ISmartDeviceService _smartDeviceService;
        private readonly IUserService _userService;
        private readonly NLog.Logger _logger;

        /// <summary>
        /// Flag byte written before the JSON block and compared against when reading; Write(byte)
        /// emits exactly one byte for it.
        /// </summary>
        private readonly byte IsJsonConfigurationValue = 1;
        /// <summary>
        /// Stamped into every header built by PrepareEmiConfig, so serialized files carry this
        /// version whatever the input model says.
        /// </summary>
        private readonly string EmiVersion = "20.0.0";

        public EmiService(IMemoryMapService memoryMapService, IApplicationService applicationService, ICryptographyService cryptographyService, IWirelessDeviceService wirelessDeviceService, ISmartDeviceService smartDeviceService, IUserService userService, ICrcService crcService)
        {
            _memoryMapService = memoryMapService;
            _applicationService = applicationService;
            _cryptographyService = cryptographyService;
            _wirelessDeviceService = wirelessDeviceService;
            _smartDeviceService = smartDeviceService;
            _crcService = crcService;
            _userService = userService;
            _logger = LogManager.GetCurrentClassLogger();
            AllowUnsupportedDevices = false;
        }

        /// <summary>
        /// Reads the file sequentially, so each step depends on the reader position the previous
        /// one left; the read order must match what Serialize writes.
        /// </summary>
        public EmiConfig Deserialize(byte[] emiFile)
        {
            var emiConfig = new EmiConfig();

            using (MemoryStream ms = new MemoryStream(emiFile))
            using (BinaryReaderString reader = new BinaryReaderString(ms))
            {
                // Size counts the size field, the header and the extra data, but not the CRC or
                // the encoded map; it also bounds the CRC check below.
                emiConfig.Size = reader.ReadInt32();
                emiConfig.Header = ReadHeader(reader);
                // Rebuilt from the parsed header rather than read from the file; it is 4 bytes
                // longer than the header on disk because of its leading zero int.
                var additionalData = GetAdditionalData(emiConfig.Header);
                emiConfig.AdditionalData = new EmiAdditionalData(additionalData);

                // Example: with a header of H bytes and an extra block of E bytes, Size is 4 + H +
                // E and additionalData is 4 + H bytes, so this yields E - 4. A file with no extra
                // block gives -4, and ReadExtraData returns null.
                int emiConfigExtraDataSize = emiConfig.Size - additionalData.Length - 4;
                emiConfig.ExtraData = ReadExtraData(reader, additionalData, emiConfigExtraDataSize);

                // The CRC sits right after the extra data and covers the first Size bytes of the
                // file; because ExtraData was parsed above, a mismatch surfaces only after that
                // parsing.
                emiConfig.Crc32 = reader.ReadUInt32();
                if (!_crcService.CheckCrc32(emiFile.Take(emiConfig.Size), emiConfig.Crc32))
                {
                    throw new WrongCrcException();
                }

                // Everything after the CRC is the encoded memory map; its device type comes from
                // the header-derived additional data.
                var configBytes = reader.ReadAllBytes();
                var plainMemoryMap = _cryptographyService.AES256Decode(configBytes);
                emiConfig.MemoryMapPlain = plainMemoryMap;
                emiConfig.Config = _memoryMapService.Deserialize(plainMemoryMap, true, emiConfig.AdditionalData.DeviceType);

                // Users are decoded last because DeserializeUsers needs Config.DeviceType, which
                // is set only on the line above.
                if (emiConfig.ExtraData != null)
                {
                    emiConfig.ExtraData.Users = DeserializeUsers(emiConfig);
                }
            }

            return emiConfig;
        }

        /// <summary>
        /// Writes the same layout Deserialize reads; the extra block is built before Size is
        /// computed because Size depends on its length.
        /// </summary>
        public byte[] Serialize(EmiConfigInputModel inputModel)
        {
            var emiConfigEntity = PrepareEmiConfig(inputModel);
            var additionalData = GetAdditionalData(emiConfigEntity.Header);
            var headerBytes = SerializeHeader(emiConfigEntity.Header);
            // additionalData is the same zero-int-plus-header bytes that Deserialize rebuilds, so
            // users encoded here decode only while the header fields stay the same.
            var extraDataBytes = SerializeExtraData(emiConfigEntity.ExtraData, additionalData, inputModel.HasJsonConfiguration, inputModel.UseBasicUsers);
            var mapBytes = _memoryMapService.Serialize(emiConfigEntity.Config);
            var encodedMapBytes = _cryptographyService.AES256Encode(mapBytes);

            // The 4 accounts for the Size field itself, so the CRC range equals exactly the first
            // Size bytes written. Example: a 30-byte header and a 50-byte extra block give Size
            // 84.
            emiConfigEntity.Size = headerBytes.Length + extraDataBytes.Length + 4;
            var bytesForCrc = Converters.ToBytes(emiConfigEntity.Size).Concat(headerBytes).Concat(extraDataBytes).ToArray();
            emiConfigEntity.Crc32 = _crcService.GetCrc32(bytesForCrc);

            byte[] result;

            using (MemoryStream stream = new MemoryStream())
            using (BinaryWriter writer = new BinaryWriter(stream))
            {
                writer.Write(emiConfigEntity.Size);
                writer.Write(headerBytes);
                writer.Write(extraDataBytes);
                // The CRC follows the data it covers; the encoded map written after it lies
                // outside the checked range.
                writer.Write(emiConfigEntity.Crc32);
                writer.Write(encodedMapBytes);
                result = stream.ToArray();
            }

            return result;
        }

        /// <summary>
        /// Size and Crc32 are left unset here, and Serialize fills them once the byte lengths are
        /// known. The JSON configuration is built even when its block will not be written.
        /// </summary>
        private EmiConfig PrepareEmiConfig(EmiConfigInputModel inputModel)
        {
            var emiConfig = new EmiConfig()
            {
                Config = inputModel.Config,
                Header = new EmiConfigHeader()
                {
                    Firmware = inputModel.Firmware,
                    SerialNumber = inputModel.SerialNumber,
                    Type = inputModel.Type,
                    Version = EmiVersion,
                },
                ExtraData = new EmiConfigExtraData()
                {
                    Users = inputModel.Users,
                    XmlConfiguration = GetXmlConfiguration(inputModel),
                    JsonConfiguration = GetJsonConfiguration(inputModel)
                },
            };

            return emiConfig;
        }

        /// <summary>
        /// Uses the same writer type as GetAdditionalData, so these bytes match what additionalData
        /// holds after its leading zero int.
        /// </summary>
        private byte[] SerializeHeader(EmiConfigHeader emiConfigHeader)
        {
            byte[] result;

            using (var stream = new MemoryStream())
            {
                using (BinaryWriterStringWithZero writer = new BinaryWriterStringWithZero(stream))
                {
                    emiConfigHeader.Serialize(writer);
                }

                // ToArray is called after the writer has been disposed; disposing flushes the
                // writer, and ToArray still works on a closed MemoryStream.
                result = stream.ToArray();
            }

            return result;
        }

        /// <summary>
        /// Writes an int length and the encrypted users, then an int length and the encrypted XML.
        /// Only when hasEmiJsonConfiguration is set does it add the flag byte, an int length and
        /// the encrypted JSON. ZeroValue is written last, and ReadExtraData walks the same
        /// sequence.
        /// </summary>
        private byte[] SerializeExtraData(EmiConfigExtraData emiConfigExtraData, byte[] additionalData, bool hasEmiJsonConfiguration, bool useBasicUsers = false)
        {
            byte[] result;

            ICollection<User> users;

            if (!useBasicUsers)
            {
                users = emiConfigExtraData.Users;
            }
            else
            {
                // Each user is replaced by the result of UserFactory.GetBasicUser; the
                // null-conditional keeps a null list null, and SerializeUsers turns null into an
                // empty array.
                users = emiConfigExtraData.Users
                ?.Select(u => UserFactory.GetBasicUser(u))
                .ToArray();
            }

            var userBytes = SerializeUsers(users);
            // Users get their own encoding, which takes additionalData, while the XML and JSON
            // blocks use plain AES-128.
            var encryptedUserBytes = _cryptographyService.EncodeUsers(userBytes, additionalData);

            var xmlConfigurationBytes = SerializeXmlConfiguration(emiConfigExtraData.XmlConfiguration);
            var encryptedXmlConfiguration = _cryptographyService.AES128Encode(xmlConfigurationBytes);

            using (var stream = new MemoryStream())
            using (BinaryWriter writer = new BinaryWriter(stream))
            {
                // Each length prefix is the encrypted size, and ReadExtraData uses it as the byte
                // count for ReadBytes.
                writer.Write(encryptedUserBytes.Length);
                writer.Write(encryptedUserBytes);
                writer.Write(encryptedXmlConfiguration.Length);
                writer.Write(encryptedXmlConfiguration);

                if (hasEmiJsonConfiguration)
                {
                    var jsonConfigurationBytes = SerializeJsonConfiguration(emiConfigExtraData.JsonConfiguration);
                    var encryptedJsonConfigurationBytes = _cryptographyService.AES128Encode(jsonConfigurationBytes);
                    writer.Write(IsJsonConfigurationValue);
                    writer.Write(encryptedJsonConfigurationBytes.Length);
                    writer.Write(encryptedJsonConfigurationBytes);
                }

                // Closes the block; ReadExtraData consumes this as its final byte.
                writer.Write(emiConfigExtraData.ZeroValue);
                result = stream.ToArray();
            }

            return result;
        }

        /// <summary>
        /// Users are written back to back, with no count or separator added here.
        /// </summary>
        private byte[] SerializeUsers(ICollection<User> users)
        {
            if (users == null)
            {
                // A null collection yields an empty array instead of throwing.
                return new byte[0];
            }

            byte[] result;
            using (var stream = new MemoryStream())
            {
                using (BinaryWriterString writer = new BinaryWriterString(stream, false))
                {
                    foreach (var user in users)
                    {
                        user.Serialize(writer);
                    }
                }

                result = stream.ToArray();
            }

            return result;
        }

        /// <summary>
        /// Devices are converted only when both device lists are present. If either list is null,
        /// both XML lists stay empty, so wireless devices are dropped even when only the smart
        /// devices are missing.
        /// </summary>
        private XmlConfiguration GetXmlConfiguration(EmiConfigInputModel inputModel)
        {
            ICollection<XmlWirelessDeviceBase> xmlWirelessDevices = new List<XmlWirelessDeviceBase>();
            ICollection<XmlSmartDeviceBase> xmlSmartDevices = new List<XmlSmartDeviceBase>();

            if (inputModel != null && inputModel.WirelessDevices != null && inputModel.SmartDevices != null)
            {
                var wirelessDevices = inputModel.WirelessDevices;
                var smartDevices = inputModel.SmartDevices;
                xmlWirelessDevices = _wirelessDeviceService.ConvertToXmlWirelessDevices(wirelessDevices);
                xmlSmartDevices = _smartDeviceService.ConvertToXmlSmartDevices(smartDevices);

                // Each of the four loops copies one interface-specific setting onto the first XML
                // device with the same serial number. The copy happens only when that XML device
                // is of the type declaring the property; other matches are left untouched.
                foreach (var detectorWithLED in wirelessDevices.Where(d => d is IDetectorWithLED))
                {
                    var xmlDevice = xmlWirelessDevices.FirstOrDefault(d => d.SerialNumber == detectorWithLED.SerialNumber);
                    if (xmlDevice != null)
                    {
                        if (xmlDevice is XmlWirelessDevice868 xmlDevice868)
                        {
                            xmlDevice868.SignalAlarmWithLED = ((IDetectorWithLED)detectorWithLED).SignalAlarmWithLED;
                        }
                    }
                }

                foreach (var detectorWithFrequentAlarms in wirelessDevices.Where(d => d is IDetectorWithFrequentAlarms))
                {
                    var xmlDevice = xmlWirelessDevices.FirstOrDefault(d => d.SerialNumber == detectorWithFrequentAlarms.SerialNumber);
                    if (xmlDevice != null)
                    {
                        if (xmlDevice is XmlWirelessDevice868 xmlDevice868)
                        {
                            xmlDevice868.VeryFrequentAlarms = ((IDetectorWithFrequentAlarms)detectorWithFrequentAlarms).VeryFrequentAlarms;
                        }
                    }
                }

                foreach (var detectorWithExternalWired in wirelessDevices.Where(d => d is IDetectorWithExternalWired))
                {
                    var xmlDevice = xmlWirelessDevices.FirstOrDefault(d => d.SerialNumber == detectorWithExternalWired.SerialNumber);
                    if (xmlDevice != null)
                    {
                        if (xmlDevice is XmlWirelessDevice868 xmlDevice868)
                        {
                            xmlDevice868.ExternalWiredDetector = ((IDetectorWithExternalWired)detectorWithExternalWired).ExternalWiredDetector;
                        }
                    }
                }
                // Remote controllers target XmlRc30Device instead of XmlWirelessDevice868.
                foreach (var remoteController in wirelessDevices.Where(r => r is IRemoteWithExtraButtons))
                {
                    var xmlDevice = xmlWirelessDevices.FirstOrDefault(d => d.SerialNumber == remoteController.SerialNumber);
                    if (xmlDevice != null)
                    {
                        if (xmlDevice is XmlRc30Device xmlDeviceRC30)
                        {
                            xmlDeviceRC30.ExtraButtonsFunctions = ((IRemoteWithExtraButtons)remoteController).ExtraButtonsFunctions;
                        }
                    }
                }
            }

            // All version entries are fixed strings except the last, which falls back to "0.0"
            // when no application service was supplied.
            var configuration = new XmlConfiguration()
            {
                XmlFileVersion = "1.0.0.0",
                Versions = new List<XmlVersion>
                {
                    new XmlVersion {Name = "Versions", Value = "1.0.0.0"},
                    new XmlVersion {Name = "WirelessDevices", Value = "1.0.0.0"},
                    new XmlVersion {Name = "Emi", Value = "1.0.0.0"},
                    new XmlVersion {Name = "Konfigurator",  Value = _applicationService != null? _applicationService.GetVerion() : "0.0"}
                },
                WirelessDevices = xmlWirelessDevices.ToList(),
                SmartDevices = xmlSmartDevices.ToList()
            };

            return configuration;
        }

        /// <summary>
        /// Only SmartHomeConfiguration comes from the model, and the version fields are constants;
        /// inputModel must not be null here because it is dereferenced without a check.
        /// </summary>
        private JsonConfiguration GetJsonConfiguration(EmiConfigInputModel inputModel)
        {
            var jsonConfiguration = new JsonConfiguration
            {
                FileVersion = "1.0",
                Versions = new List<JsonVersion>
                {
                    new JsonVersion {Name = "SmartHomeConfiguration", Value = "1.0" }
                },
                SmartHomeConfiguration = inputModel.SmartHomeConfiguration
            };

            return jsonConfiguration;
        }

        /// <summary>
        /// These overrides must match the ones DeserializeXml builds; otherwise device elements
        /// written under their XmlName would not map back to their types.
        /// </summary>
        private byte[] SerializeXmlConfiguration(XmlConfiguration xmlFileConfiguration)
        {
            byte[] data;
            var xmlAttributeOverrides = new XmlAttributeOverrides();
            xmlAttributeOverrides = GetWirelessDevicesXmlAttributeOverrides(xmlAttributeOverrides);
            xmlAttributeOverrides = GetSmartDevicesXmlAttributeOverriders(xmlAttributeOverrides);
            var xmlSerialiser = new XmlSerializer(typeof(XmlConfiguration), xmlAttributeOverrides);

            using (MemoryStream ms = new MemoryStream())
            {
                // Declares one namespace prefix on the root element; the caller AES-128 encodes
                // the resulting bytes.
                xmlSerialiser.Serialize(ms, xmlFileConfiguration, new XmlSerializerNamespaces(new[] { new XmlQualifiedName("VND", "http://www.vendor.example") }));
                data = ms.ToArray();
            }

            return data;
        }

        /// <summary>
        /// The settings mirror those ReadExtraData uses to deserialize, and StringEnumConverter
        /// writes enums as names so both sides agree.
        /// </summary>
        private byte[] SerializeJsonConfiguration(JsonConfiguration jsonConfiguration)
        {
            var json = JsonConvert.SerializeObject(jsonConfiguration, Newtonsoft.Json.Formatting.Indented, new JsonSerializerSettings()
            {
                //https://newtonsoft.com/json/help/html/T_Newtonsoft_Json_TypeNameAssemblyFormatHandling.htm
                TypeNameAssemblyFormatHandling = TypeNameAssemblyFormatHandling.Simple,
                Converters = new List<JsonConverter>()
                    {
                        new StringEnumConverter()
                    },
            });

            // ReadExtraData turns these bytes back into text with ToUTF8String.
            var data = Converters.ToBytes(json);

            return data;
        }

        /// <summary>
        /// Deserializing the header advances the shared reader, leaving it at the start of the
        /// extra-data block.
        /// </summary>
        private EmiConfigHeader ReadHeader(BinaryReader reader)
        {
            var header = new EmiConfigHeader();
            header.Deserialize(reader);

            return header;
        }

        /// <summary>
        /// Writes a zero with Write(0), which takes four bytes, followed by the serialized header.
        /// Example: a 30-byte header yields 34 bytes.
        /// </summary>
        private byte[] GetAdditionalData(EmiConfigHeader resultHeader)
        {
            byte[] data;

            using (var stream = new MemoryStream())
            {
                using (var writer = new BinaryWriterStringWithZero(stream))
                {
                    writer.Write(0);
                    resultHeader.Serialize(writer);
                }

                data = stream.ToArray();
            }

            return data;
        }

        /// <summary>
        /// Returns null when there is no extra data. Otherwise it reads the users, then reads the
        /// XML and optional JSON blocks only when the remaining size shows they are present.
        /// </summary>
        private EmiConfigExtraData ReadExtraData(BinaryReader reader, byte[] additionalData, int emiConfigExtraDataSize)
        {
            if (emiConfigExtraDataSize <= 0)
            {
                return null;
            }

            var extraData = new EmiConfigExtraData();
            // The int read here is used as the byte count for ReadBytes.
            int userCount = reader.ReadInt32();
            var encryptedUsersBytes = reader.ReadBytes(userCount);
            extraData.UserDataBytes = _cryptographyService.DecodeUsers(encryptedUsersBytes, additionalData);

            // Example: a block holding only users and a closing byte is 4 + U + 1 bytes, so
            // emiConfigExtraDataSize is U + 1. The test then fails, the single closing byte is
            // consumed and the XML is skipped.
            if (!(emiConfigExtraDataSize > encryptedUsersBytes.Length + 1))
            {
                reader.ReadByte();
                return extraData;
            }

            extraData.XmlConfigurationLength = reader.ReadInt32();
            var encryptedConfiguration = reader.ReadBytes(extraData.XmlConfigurationLength);
            var configurationBytes = _cryptographyService.AES128Decode(encryptedConfiguration);
            // Drops any bytes before the first '<' so the XML parser starts at markup.
            configurationBytes = configurationBytes.Skip(configurationBytes.GetFirstOccurance(60)).ToArray();  // Limiter '<'
            var xmlConfiguration = configurationBytes.ToUTF8String();
            extraData.XmlConfiguration = DeserializeXml(xmlConfiguration);

            // When this byte equals 1, a JSON block follows; any other value means no JSON, and
            // the byte is handled by the closing step below.
            byte isJsonConfiguration = reader.ReadByte();
            if (isJsonConfiguration == this.IsJsonConfigurationValue)
            {
                extraData.JsonConfigurationLength = reader.ReadInt32();
                var encryptedJsonConfiguration = reader.ReadBytes(extraData.JsonConfigurationLength);
                var jsonConfigurationBytes = _cryptographyService.AES128Decode(encryptedJsonConfiguration);
                var jsonConfiguration = jsonConfigurationBytes.ToUTF8String();
                extraData.JsonConfiguration = JsonConvert.DeserializeObject<JsonConfiguration>(jsonConfiguration,
                    new JsonSerializerSettings()
                    {
                        TypeNameAssemblyFormatHandling = TypeNameAssemblyFormatHandling.Simple,
                        Converters = new List<JsonConverter>()
                        {
                            new StringEnumConverter()
                        },
                    });
            }

            // A flag of 0 was itself the block's closing byte, so nothing more is read. Any
            // nonzero flag, including 1 after a JSON block, is followed by one more byte, which is
            // consumed here so the reader ends at the CRC.
            if (isJsonConfiguration != 0)
            {
                reader.ReadByte();
            }
            return extraData;
        }

        /// <summary>
        /// Old tag names are rewritten first, so the overrides below need only the current XmlName
        /// of each device type.
        /// </summary>
        private XmlConfiguration DeserializeXml(string xmlText)
        {
            xmlText = ProcessWirelessDevicesCompatibilityNames(xmlText);

            XmlConfiguration xmlConfigurationModel;
            var xmlAttributeOverrides = new XmlAttributeOverrides();
            xmlAttributeOverrides = GetWirelessDevicesXmlAttributeOverrides(xmlAttributeOverrides);
            xmlAttributeOverrides = GetSmartDevicesXmlAttributeOverriders(xmlAttributeOverrides);

            var xmlSerialiser = new XmlSerializer(typeof(XmlConfiguration), xmlAttributeOverrides);
            // DTD processing is prohibited and no resolver is set, so the reader does not resolve
            // external entities.
            var xmlReaderSettings = new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null };

            using (var textReader = new StringReader(xmlText))
            using (var xmlReader = XmlReader.Create(textReader, xmlReaderSettings))
            {
                xmlConfigurationModel = (XmlConfiguration)xmlSerialiser.Deserialize(xmlReader);
            }

            return xmlConfigurationModel;
        }

        /// <summary>
        /// Failures inside the user service are logged and an empty list is returned, so a bad user
        /// block does not stop the rest of the file from loading. GetBlankDevice sits outside the
        /// try, so its exceptions still propagate.
        /// </summary>
        private ICollection<User> DeserializeUsers(EmiConfig emiconfig)
        {
            var users = new List<User>();
            IDevice device = DeviceFactory.GetBlankDevice(emiconfig.Config.DeviceType, AllowUnsupportedDevices);

            try
            {
                var userData = emiconfig.ExtraData.UserDataBytes;
                users = _userService.DeserializeUsers(userData, device);
            }
            catch (Exception ex)
            {
                _logger.Error($"Cannot deserialize users from emi file: {ex}");
            }

            return users;
        }

        // replaces outdated WirelessDevice xml names in a saved config with the current ones
        private string ProcessWirelessDevicesCompatibilityNames(string xmlText)
        {
            // Only the first opening and first closing WirelessDevices tags are used, and tags are
            // matched exactly, so elements with attributes or whitespace inside the brackets are
            // not renamed.
            var wirelessDevicesOpenTag = "<WirelessDevices>";
            var wirelessDevicesClosingTag = "</WirelessDevices>";

            var wirelessDevicesOpenTagIndex = xmlText.IndexOf(wirelessDevicesOpenTag);
            var wirelessDevicesClosingTagIndex = xmlText.IndexOf(wirelessDevicesClosingTag);
            // Example: an opening tag at index 40 and a closing tag at 100 give 100 - 40 - 17 = 43
            // characters of inner text, starting at index 57.
            var textToAnalyzeLengh = wirelessDevicesClosingTagIndex - wirelessDevicesOpenTagIndex - wirelessDevicesOpenTag.Length;

            // IndexOf returns -1 when a tag is missing, so both tags must be found; an index of 0
            // is also rejected, and an empty section needs no rewrite.
            if (wirelessDevicesOpenTagIndex > 0 && wirelessDevicesClosingTagIndex > 0 && textToAnalyzeLengh > 0)
            {
                var wirelessDevicesXmlTypes = Assembly
                .GetAssembly(typeof(WirelessDevice)).GetTypes()
                .Where(type => type.GetCustomAttributes(typeof(WirelessDeviceAttribute), true).Length > 0).ToList();

                var textToAnalyze = xmlText.Substring(wirelessDevicesOpenTagIndex + wirelessDevicesOpenTag.Length, textToAnalyzeLengh);
                foreach (var xmlType in wirelessDevicesXmlTypes)
                {
                    // Each marked type is instantiated with its parameterless constructor only to
                    // read its XML names.
                    var device = (WirelessDevice)Activator.CreateInstance(xmlType);
                    string[] compatibilityNames = device.GetXmlWirelessDevice().XmlCompatibilityNames;
                    if (compatibilityNames != null)
                    {
                        var deviceXmlName = device.GetXmlWirelessDevice().XmlName;
                        var expectedXmlOpenTag = "<" + deviceXmlName + ">";
                        var expectedXmlClosingTag = "</" + deviceXmlName + ">";

                        foreach (var compatibilityName in compatibilityNames)
                        {
                            var currentOpenTag = "<" + compatibilityName + ">";
                            var currentClosingTag = "</" + compatibilityName + ">";
                            // Replacements touch every occurrence inside the section, while text
                            // outside the WirelessDevices element is left as it was.
                            textToAnalyze = textToAnalyze.Replace(currentOpenTag, expectedXmlOpenTag);
                            textToAnalyze = textToAnalyze.Replace(currentClosingTag, expectedXmlClosingTag);
                        }
                    }
                }

                // Reassembles the text from everything up to and including the opening tag, then
                // the rewritten section, then everything from the closing tag onward.
                xmlText = xmlText.Substring(0, wirelessDevicesOpenTagIndex + wirelessDevicesOpenTag.Length) + textToAnalyze + xmlText.Substring(wirelessDevicesClosingTagIndex);
            }

            return xmlText;
        }

        #region Wireless Device XmlAttributeOverrides
        /// <summary>
        /// Maps the XmlName of each marked wireless device type to its XML device class inside the
        /// WirelessDevices array, so the serializer can write and read the polymorphic list. The
        /// same overrides object is then extended with smart devices.
        /// </summary>
        private XmlAttributeOverrides GetWirelessDevicesXmlAttributeOverrides(XmlAttributeOverrides xmlAttributeOverrides)
        {
            var wirelessDevicesXmlTypes = Assembly
                .GetAssembly(typeof(WirelessDevice)).GetTypes()
                .Where(type => type.GetCustomAttributes(typeof(WirelessDeviceAttribute), true).Length > 0).ToList();

            var xmlAttribute = new XmlAttributes { XmlArray = new XmlArrayAttribute("WirelessDevices") };

            foreach (var xmlType in wirelessDevicesXmlTypes)
            {
                // Every marked type needs a public parameterless constructor, since
                // Activator.CreateInstance throws otherwise.
                var device = (WirelessDevice)Activator.CreateInstance(xmlType);
                var name = device.GetXmlWirelessDevice().XmlName;
                var type = device.GetXmlWirelessDevice().GetType();
                var arrayItem = new XmlArrayItemAttribute(name, type);
                xmlAttribute.XmlArrayItems.Add(arrayItem);
            }

            // XmlAttributeOverrides.Add throws if this member already has overrides on the same
            // object, so each builder runs once per overrides instance.
            xmlAttributeOverrides.Add(typeof(XmlConfiguration), "WirelessDevices", xmlAttribute);
            return xmlAttributeOverrides;
        }
        #endregion

        #region Smart Device XmlAttributeOverrides
        /// <summary>
        /// Follows the same pattern as the wireless builder, for the SmartDevices array and the
        /// types marked with SmartDeviceAttribute.
        /// </summary>
        private XmlAttributeOverrides GetSmartDevicesXmlAttributeOverriders(XmlAttributeOverrides xmlAttributeOverrides)
        {
            var smartDevicesXmlTypes = Assembly
                .GetAssembly(typeof(SmartDevice)).GetTypes()
                .Where(type => type.GetCustomAttributes(typeof(SmartDeviceAttribute), true).Length > 0).ToList();

            var xmlAttribute = new XmlAttributes { XmlArray = new XmlArrayAttribute("SmartDevices") };

            foreach (var xmlType in smartDevicesXmlTypes)
            {
                var device = (SmartDevice)Activator.CreateInstance(xmlType);
                var name = device.GetXmlSmartDevice().XmlName;
                var type = device.GetXmlSmartDevice().GetType();
                var arrayItem = new XmlArrayItemAttribute(name, type);
                xmlAttribute.XmlArrayItems.Add(arrayItem);
            }

            xmlAttributeOverrides.Add(typeof(XmlConfiguration), "SmartDevices", xmlAttribute);
            return xmlAttributeOverrides;
        }
        #endregion
    }
}
