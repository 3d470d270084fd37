/*
 * Drives a connected device over a packet protocol: each public operation builds a request packet,
 * sends it through the packet mediator and returns data taken from the matching reply. Almost
 * every exchange goes through SendAndRecievePacket, which retries failed sends, re-reads after
 * broken replies and skips replies that do not match the request. Bulk transfers (configuration,
 * history pages, firmware, SD sectors) are split into many such exchanges and report progress
 * through the shared feedback model. Error characters or result codes in replies are turned into
 * typed exceptions by the helpers in the Exceptions region. OpenConnection or
 * OpenConnectionWithMediator must run first, because they set the mediator, the cancellation token
 * and the feedback model that the other methods rely on.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using GaltaLio.Domain;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.History;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.Snap;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Exceptions;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Services.SnapPacketMediator;
using GaltaLio.Tcl.Domain.MultiData;
using GaltaLio.Utils;
using GaltaLio.Utils.BinaryReadersWriters;
using GaltaLio.Resources;
using NLog;

namespace GaltaLio.Services
{
    public class SnapService : ISnapService
    {
        private const int MaxDataSize = 256;
        private const int DiagnosticCode = 3;
        private const int ProgrammingCode = 12;

        private readonly ICrcService _crcService;
        private readonly IDeviceService _deviceService;
        private readonly IMemoryMapService _memoryMapService;
        private readonly ICryptographyService _cryptographyService;
        private readonly IBinarySerializeService _serializeService;
        private readonly IParserService _snapParserService;
        private readonly ISmartDeviceService _smartDeviceService;
        private readonly IFirmwareService _firmwareService;

        /// <summary>
        /// _feedback, _snapPacketMediator and _cancellationToken are assigned only by the two open
        /// methods. Until one of them runs, the mediator is null, so methods that call it without a
        /// null check (SendAndRecievePacket, CheckProgrammingMode, ResetDevice) throw
        /// NullReferenceException. The chunked transfers also need _feedback for progress.
        /// </summary>
        private ConnectionFeedbackModel _feedback;
        private ISnapPacketMediator _snapPacketMediator;
        private readonly Logger _logger;
        private CancellationToken _cancellationToken;

        public SnapService(ICrcService crcService, IDeviceService deviceService, IMemoryMapService memoryMapService, IBinarySerializeService serializeService,
            ICryptographyService cryptographyService, IParserService snapParserService, ISmartDeviceService smartDeviceService, IFirmwareService firmwareService)
        {
            _crcService = crcService;
            _deviceService = deviceService;
            _memoryMapService = memoryMapService;
            _cryptographyService = cryptographyService;
            _serializeService = serializeService;
            _snapParserService = snapParserService;
            _smartDeviceService = smartDeviceService;
            _firmwareService = firmwareService;
            _logger = LogManager.GetCurrentClassLogger();
        }

        public void OpenConnection(ISerialPortAdapter serialPort, CancellationToken token, ConnectionFeedbackModel feedback,
            bool closePortBeforeOpen = true)
        {
            // A new mediator is created on every call, replacing any earlier one, and it gets the
            // 8-bit CRC function of the CRC service for framing its packets.
            _snapPacketMediator = new SnapPacketMediator.SnapPacketMediator();
            _snapPacketMediator.OpenConnection(serialPort, token, feedback, _crcService.GetCrc8, closePortBeforeOpen);
            // The token is also kept here because CheckProgrammingMode polls it directly between
            // attempts.
            _cancellationToken = token;
            _feedback = feedback;
        }

        public void OpenConnectionWithMediator(ISnapPacketMediator mediator, CancellationToken token, ConnectionFeedbackModel feedback)
        {
            // The given mediator is used as it is and is not opened here, so the caller must
            // supply one that is already connected.
            _snapPacketMediator = mediator;
            _cancellationToken = token;
            _feedback = feedback;
        }

        // ResetCancellationToken - resets the cancellation token to the default state.
        public void ResetCancellationToken()
        {
            // The null-conditional call makes this a no-op when no connection has been opened yet.
            _snapPacketMediator?.ResetCancellationToken();
        }

        public void CloseConnection()
        {
            _snapPacketMediator?.CloseConnection();
        }

        public bool StartListening()
        {
            var packet = new SnapPacket_Ks();
            // Returns the Result flag of the matching reply; transport failures that survive the
            // retries surface as exceptions instead of false.
            return SendAndRecievePacket(packet).Result;
        }

        public bool StopListening()
        {
            var packet = new SnapPacket_Kp();
            return SendAndRecievePacket(packet).Result;
        }

        public void SetDiagnosticModeRequest()
        {
            // DiagnosticCode is sent as the only data byte. The packet goes straight to the
            // mediator rather than through SendAndRecievePacket, so no reply is awaited or
            // checked.
            var packet = new SnapPacket_Data {Data = new[] {(byte) DiagnosticCode}, Cancellable = false};
            _snapPacketMediator?.SendPacket(packet, false);
        }

        public void SetProgrammingModeRequest()
        {
            var packet = new SnapPacket_Data {Data = new[] {(byte) ProgrammingCode}};
            // After the first request, CheckProgrammingMode keeps polling and resending until the
            // device confirms the mode, and throws if it never does.
            _snapPacketMediator?.SendPacket(packet, true);
            CheckProgrammingMode();
        }

        /// <summary>
        /// Polls until two consecutive CheckForDeviceProgramming calls return the same non-empty
        /// code, waiting about one second before each pass and resending the programming request
        /// after each failed pass. It ends early on cancellation and throws when no confirmation
        /// was obtained.
        /// </summary>
        private void CheckProgrammingMode()
        {
            var packet = new SnapPacket_Data {Data = new[] {(byte) ProgrammingCode}};
            // Environment.TickCount counts milliseconds, so the elapsed time compared against
            // Constants.ConnectTimeout is in milliseconds.
            var startTime = Environment.TickCount;
            var hasCRCResponse = false;
            var cancel = false;

            // Starting at -1 makes the loop condition true on the first pass for any non-negative
            // ConnectTimeout.
            var connectionElapsedTime = -1;
            while (!cancel && !hasCRCResponse && connectionElapsedTime < Constants.ConnectTimeout)
            {
                // If ConnectTimeout is equal to 0 it means connect infinitely
                if (Constants.ConnectTimeout > 0)
                {
                    if (!_cancellationToken.IsCancellationRequested)
                    {
                        // wait between each attempt to give the device enough time to start/set up the connection.
                        // Do it this way so it can be cancelled
                        for (var k = 0; k < 5; k++)
                        {
                            // Checking the token before each of the five 200 ms sleeps means a
                            // cancellation interrupts the one-second pause within about 200 ms.
                            if (_cancellationToken.IsCancellationRequested)
                            {
                                cancel = true;
                                break;
                            }
                            Thread.Sleep(200);
                        }

                        if (!cancel)
                        {
                            cancel = _cancellationToken.IsCancellationRequested;
                        }
                    }
                    else
                    {
                        // This branch runs when the token is already cancelled at the start of a
                        // pass. cancel stays false here, so one more programming check runs below,
                        // and then the token read sets cancel and ends the loop.
                        Thread.Sleep(1000);
                    }
                }

                if (!cancel)
                {
                    // With a positive timeout this is the real elapsed time; otherwise it is
                    // pinned to 0 and no waiting is done between passes.
                    connectionElapsedTime = Constants.ConnectTimeout > 0 ? Environment.TickCount - startTime : 0;
                    // CheckForDeviceProgramming returns null when its request failed and an empty
                    // string when the reply describes something other than the request. Null
                    // passes the non-empty test below but is rejected by the null test in the
                    // second comparison, so it only leads to another attempt.
                    var programmingModeCode = CheckForDeviceProgramming();

                    cancel = _cancellationToken.IsCancellationRequested;
                    if (programmingModeCode != "" && !cancel)
                    {
                        //if the code isn't empty packet sending succeeded, so connection exists and there's nothing more to do
                        var checkedInProgrammingModeSuccesfully = CheckForDeviceProgramming();
                        if (programmingModeCode != null && checkedInProgrammingModeSuccesfully == programmingModeCode)
                        {
                            hasCRCResponse = true;
                        }
                    }

                    cancel = _cancellationToken.IsCancellationRequested;
                    if (!hasCRCResponse && !cancel)
                    {
                        // The programming request is resent only after a failed, uncancelled pass,
                        // so the device gets a fresh request before the next check.
                        _snapPacketMediator.SendPacket(packet, true);
                    }
                }
            }

            // Both a cancelled loop and an exhausted timeout end here without a confirmed code.
            // With a positive ConnectTimeout the caller sees a TimeoutException; otherwise it sees
            // a SnapException.
            if (!hasCRCResponse)
            {
                if (Constants.ConnectTimeout > 0)
                {
                    throw new TimeoutException();
                }

                throw new SnapException(Resource.UnexpectedResponse);
            }
        }

        public string CheckForDeviceProgramming()
        {
            // Requests the ScmdIdProdVer field with the programming variant of the info packet and
            // returns the reply's Code. The result is an empty string when the reply's DeviceInfo
            // or Name differs from the request, and null when any exception occurs (logged at Info
            // level).
            var packet = new SnapPacket_C_Programming {DeviceInfo = DeviceInfo.ScmdIdProdVer};
            try
            {
                var result = SendAndRecievePacket(packet);
                if (result.DeviceInfo != packet.DeviceInfo || result.Name != packet.Name)
                {
                    return string.Empty;
                }

                return result.Code;
            }
            catch (Exception ex) 
            {
                // Return null when the programming mode check fails
                _logger.Info($"Cannot validate programming mode check: {ex}");
                return null;
            }
        }

        public void SetTime(DateTime dateTime)
        {
            // The reply is read only to confirm delivery; its content is discarded, and failures
            // that survive the retries propagate as exceptions.
            var packet = new SnapPacket_d(dateTime);
            SendAndRecievePacket(packet);
        }

        #region MainListeningMode

        public AuthorizationType CheckCode(string code)
        {
            // A null code is sent as an empty string, so the device always receives a code field.
            // The result is the AuthorizationType parsed from the reply.
            var packet = new SnapPacket_P {Code = code ?? string.Empty};

            return SendAndRecievePacket(packet).AuthorizationType;
        }

        public DeviceBasicInfo GetDeviceBasicInfo()
        {
            // These four strings are what the device service uses to identify the model; GetDevice
            // sends the same four queries.
            var firmwareVersionString = GetDeviceInfo(DeviceInfo.ScmdIdProdVer);
            var hardwareString = GetDeviceInfo(DeviceInfo.ScmdIdProdId);
            var cpxLiteFirmwareVersion = GetDeviceInfo(DeviceInfo.ScmdIdSnapSoftModules);
            var memoryMapVersion = GetDeviceInfo(DeviceInfo.ScmdIdFlashSize);

            // HW (IntStringHex) (ver) - hardwareVersion
            var hardwareVersion = GetDeviceInfo(DeviceInfo.ScmdIdBoardVer).HexToUInt();

            // Firmware version
            var firmwareVersion = GetDeviceInfo(DeviceInfo.FirmwareVersion).HexToUInt();

            // (IntAscii) (fix) (ver) - serial
            var serialNiumberString = GetDeviceInfo(DeviceInfo.ScmdIdSerial);

            // FIFO version
            var fifoVersion = int.Parse(GetDeviceInfo(DeviceInfo.ScmdIdEfifoVersion));

            var device = _deviceService.GetDeviceUsingBasicInfo(hardwareString, firmwareVersionString,
                cpxLiteFirmwareVersion, memoryMapVersion);
            // FifoVersion is parsed as a decimal number with int.Parse, which throws
            // FormatException on a non-numeric reply, while ReadHistoryPages reads the same field
            // with HexToUInt. The serial number goes from hex to decimal text, for example "1A"
            // becomes 26 and then "26".
            return new DeviceBasicInfo
            {
                Type = device.Type,
                SerialNumber = serialNiumberString.HexToUInt().ToString(),
                HardwareVersion = _firmwareService.ParseVersionNumber(_firmwareService.GetFirmware(hardwareVersion)),
                FirmwareVersion = _firmwareService.ParseVersionNumber(_firmwareService.GetFirmware(firmwareVersion)),
                FifoVersion = fifoVersion
            };
        }

        public DeviceType GetDeviceType()
        {
            // Each call sends four device-info requests through GetDevice, and a null device maps
            // to DeviceType.None.
            return GetDevice()?.Type ?? DeviceType.None;
        }

        public IDevice GetDevice()
        {
            var firmwareVersionString = GetDeviceInfo(DeviceInfo.ScmdIdProdVer);
            var hardwareString = GetDeviceInfo(DeviceInfo.ScmdIdProdId);
            var cpxLiteFirmwareVersion = GetDeviceInfo(DeviceInfo.ScmdIdSnapSoftModules);
            var memoryMapVersion = GetDeviceInfo(DeviceInfo.ScmdIdFlashSize);
            
            return _deviceService.GetDeviceUsingBasicInfo(hardwareString, firmwareVersionString,
                cpxLiteFirmwareVersion, memoryMapVersion);
        }

        public string GetDeviceInfo(DeviceInfo deviceInfo)
        {
            // IgnoreAllErrors is false for this query. The raw Code string is returned unchanged,
            // and callers convert numeric fields with HexToUInt.
            var packet = new SnapPacket_C {DeviceInfo = deviceInfo, IgnoreAllErrors = false};
            var result = SendAndRecievePacket(packet);
            return result.Code;
        }

        public DeviceModules GetDeviceModules()
        {
            var packet = new SnapPacket_N {Cancellable = false, IgnoreAllErrors = false};
            var result = SendAndRecievePacket(packet);

            // A reply without ActiveModules yields an empty DeviceModules object rather than null.
            return result.ActiveModules ?? new DeviceModules();
        }

        public void ResetDevice()
        {
            var packet = new SnapPacket_Z();
            // The reset packet is sent without waiting for a reply, since none is read here.
            _snapPacketMediator.SendPacket(packet, true);
        }

        public KeeloqFrameSBase ListenWirelessDevice()
        {
            var packet = new SnapPacket_Kg();
            // The first request reads the KeeloqFrameS433 property. Only when that is null does a
            // second request with SnapPacket_KG read KeeloqFrameS868, and null is returned if both
            // are empty.
            KeeloqFrameSBase keeloqFrame = SendAndRecievePacket(packet).KeeloqFrameS433;

            if (keeloqFrame == null)
            {
                var packet868 = new SnapPacket_KG();
                keeloqFrame = SendAndRecievePacket(packet868).KeeloqFrameS868;
            }

            return keeloqFrame;
        }

        #endregion

        #region DeviceLogic

        /// <summary>
        /// Reads the configuration that the device's primary config choice points to. It first
        /// reads the config choice, then the header at that address, and then the whole pool in
        /// read-packet-sized chunks. If the choice says the data is encoded, the data is decoded
        /// with the device serial before being deserialized.
        /// </summary>
        public Config GetConfig(string code, DeviceType deviceType)
        {
            var configData = new List<byte>();
            var serialNumber = GetDeviceInfo(DeviceInfo.ScmdIdSerial);
            // SnapPacket_G.MaxLength bounds the size of each read request, so the pool is fetched
            // in pieces of at most this many bytes.
            var dataLenght = SnapPacket_G.MaxLength;
            // read config choice
            // load configuration data available in memory
            var configChoice = GetPrimaryConfigChoice(code);
            var configAddress = configChoice.PrimaryConfigHeaderAddress;
            var header = GetConfigHeader(configAddress, serialNumber, configChoice.IsEncoded, code);
            // bytes to read
            var memoryMapLength = header.PoolAddressEnd;
            var endMemory = configAddress + memoryMapLength;

            for (var a = configAddress; a < endMemory; a += dataLenght)
            {
                // The last chunk is shortened to what remains. With a chunk size of 250, a
                // 600-byte pool is read as 250, 250 and 100 bytes.
                var len = (byte) Math.Min(dataLenght, endMemory - a);
                var config = ReadMemoryPart(a, len, code);
                configData.AddRange(config);
                var progress = Functions.ChangeAsPercent(a - configAddress + 256, memoryMapLength);
                _feedback.ChangeProgressValue(progress);
            }

            // The first four bytes are kept as read, because SendConfig stores the configuration
            // CRC there in plain form. Only the bytes after them are decoded, with the serial and
            // an offset of 4 passed to the decoder.
            if (configChoice.IsEncoded)
            {
                var mapWithoutConfig = configData.Take(4).ToList();
                mapWithoutConfig.AddRange(_cryptographyService.DecodeMemoryMap(configData.Skip(4).ToArray(),
                    serialNumber.HexToUInt(), 4));
                // CRC checking is switched off during deserialization, and the device type from
                // the caller is forced instead of being detected from the data.
                return _memoryMapService.Deserialize(mapWithoutConfig.ToArray(), checkCrc: false, forceDeviceType: deviceType);
            }
            return _memoryMapService.Deserialize(configData.ToArray(), checkCrc: false, forceDeviceType: deviceType);
        }

        /// <summary>
        /// Serializes and encodes the configuration, puts a CRC into its first four bytes and
        /// streams it to the device through the buffer. Normally it writes through relative write
        /// packets and then sends the swap command. For a defaults restoral it first writes a new
        /// config choice and then writes the data to two absolute locations, with no swap.
        /// </summary>
        public void SendConfig(Config deviceConfig, DeviceProperties deviceProperties, bool isDefaultsRestoral = false)
        {
            // 0xfd (253) is the most bytes loaded into the device buffer per write step.
            const byte dataLenght = 0xfd;

            var helperSerialNumber = GetDeviceInfo(DeviceInfo.ScmdIdSerial);
            // The map block size reported by the device sets the length that the memory map
            // service serializes to.
            var memorySizeRead = GetDeviceInfo(DeviceInfo.ScmdIdMapBlockSize);
            var memorySizeParsed = memorySizeRead.HexToUInt();
            var configurationBytes = _memoryMapService.Serialize(deviceConfig, (int) memorySizeParsed);
            var encodedConfiguration =
                _cryptographyService.EncodeMemoryMap(configurationBytes, helperSerialNumber.HexToUInt()).ToArray();
            // the configuration crc is written into the first four bytes
            {
                // The CRC covers the bytes from index 4 up to PoolAddressEnd. Reversing the
                // BitConverter output stores it most significant byte first on a little-endian
                // host, so a CRC of 0x12345678 is written as 12 34 56 78.
                var dataToCrc = encodedConfiguration.Skip(4).Take((int) deviceConfig.ConfigHeader.PoolAddressEnd - 4);
                var configCrc = _crcService.GetCrc32(dataToCrc);
                for (var i = 0; i < 4; i++)
                {
                    encodedConfiguration[i] = BitConverter.GetBytes(configCrc).Reverse().ElementAt(i);
                }
            }

            // config locations
            uint primaryConfigAddress = 0;
            // Both addresses stay 0 unless a restoral is running. In that case the normal path
            // writes with relative packets starting at offset 0 of the area the device assigns.
            uint secondaryConfigAddress = 0;

            if (isDefaultsRestoral)
            {
                // do default restoral
                var hardwareMemorySize = memorySizeParsed > 0 ? memorySizeParsed : deviceProperties.Hardware.MemorySize;
                // The primary copy starts at FirstConfigOffset and the secondary copy starts one
                // memory size later, and both are marked as encoded, which matches the encoding
                // applied above.
                var configChoice = new ConfigChoice
                {
                    PrimaryConfigHeaderAddress = MemoryMap.FirstConfigOffset,
                    SecondaryConfigHeaderAddress = MemoryMap.FirstConfigOffset + hardwareMemorySize,
                    IsEncoded = true
                };

                // set config choice offsets
                SetConfigChoiceCrc(ref configChoice);

                var configChoiceToSend = configChoice.ToBytes();
                // The serialized choice is loaded into the buffer once and then committed twice,
                // to the primary and the backup choice offsets, with absolute writes.
                SendDataToBuffer(configChoiceToSend);
                WriteBufferToMemoryAbsolute(MemoryMap.PrimaryConfigChoiceOffset, (byte) configChoiceToSend.Length);
                WriteBufferToMemoryAbsolute(MemoryMap.BackupConfigChoiceOffset, (byte) configChoiceToSend.Length);
                primaryConfigAddress = configChoice.PrimaryConfigHeaderAddress;
                secondaryConfigAddress = configChoice.SecondaryConfigHeaderAddress;
            }

            // Each step loads up to 253 bytes and commits exactly the count that was loaded. A
            // 600-byte image goes in steps of 253, 253 and 94, with a stops at 253, 506 and 600.
            for (uint a = 0; a < configurationBytes.Length;)
            {
                var lengthWritten = SendDataToBuffer(encodedConfiguration, a, dataLenght);
                // In a restoral the same buffer content is committed to both copies before the
                // next chunk is loaded.
                WriteBufferToMemory(primaryConfigAddress + a, lengthWritten, isDefaultsRestoral);
                if (isDefaultsRestoral)
                {
                    WriteBufferToMemory(secondaryConfigAddress + a, lengthWritten, isDefaultsRestoral);
                }

                a += lengthWritten;
                var progress = Functions.ChangeAsPercent(a, configurationBytes.Length);
                _feedback.ChangeProgressValue(progress);
            }

            //after whole configuration is sent
            if (!isDefaultsRestoral)
            {
                // The swap reply's bool result is discarded here. Write failures were already
                // raised as exceptions during the loop.
                SwapConfiguration();
            }
        }

        /// <summary>
        /// Reads the first 128 bytes at the config address, decodes them with the serial when
        /// encoded, and reads the header big-endian.
        /// </summary>
        private ConfigHeader GetConfigHeader(uint startAddress, string serialNumber, bool isEncoded, string code)
        {
            var configHeader = new ConfigHeader();
            var data = ReadMemoryPart(startAddress, 128, code);
            if (isEncoded)
            {
                data = _cryptographyService.DecodeMemoryMap(data, serialNumber.HexToUInt());
            }

            using var stream = new MemoryStream(data);
            using BinaryReader reader = new BinaryReaderBigEndian(stream);
            configHeader.Deserialize(reader);
            return configHeader;
        }

        private bool SwapConfiguration()
        {
            var packet = new SnapPacket_s();

            var result = SendAndRecievePacket(packet).Result;

            return result;
        }

        /// <summary>
        /// Loads a slice of data into the device buffer and returns how many bytes were sent. A
        /// length of 0, or one larger than what is left, becomes the rest of the array. When offset
        /// is at or past the end, nothing is sent and 0 is returned.
        /// </summary>
        private byte SendDataToBuffer(byte[] data, uint offset = 0, byte length = 0)
        {
            var bytesLeft = data.Length - offset;
            if (bytesLeft > 0)
            {
                if (length > bytesLeft || length == 0)
                {
                    // The byte cast keeps only the low eight bits, so callers that pass length 0
                    // with more than 255 bytes remaining get a truncated slice length.
                    length = (byte) bytesLeft;
                }
            }

            if (length > 0)
            {
                var packet = new SnapPacket_B
                {
                    Length = length,
                    Data = data.Skip((int) offset).Take(length).ToArray()
                };
                SendAndRecievePacket(packet);
            }

            return length;
        }

        private ConfigChoice GetPrimaryConfigChoice(string code)
        {
            var configChoice = new ConfigChoice();

            // The config choice is read with the standard little-endian BinaryReader, unlike the
            // config header, which uses the big-endian reader.
            using var m = new MemoryStream(ReadMemoryPart(MemoryMap.PrimaryConfigChoiceOffset, ConfigChoice.Length, code));
            using BinaryReader reader = new BinaryReader(m);
            configChoice.Deserialize(reader);
            return configChoice;
        }

        /// <summary>
        /// Serializes the choice and computes CRC32 over its first LengthWithoutCrc bytes, which
        /// leaves out the CRC field itself. The parameter is taken by ref so that the caller's
        /// value carries the CRC when it is later converted to bytes.
        /// </summary>
        private void SetConfigChoiceCrc(ref ConfigChoice configChoice)
        {
            byte[] configChoiceBytes;
            using (var stream = new MemoryStream())
            {
                using (var writer = new BinaryWriter(stream))
                {
                    configChoice.Serialize(writer);
                }
                configChoiceBytes = stream.ToArray();
            }

            var crc = _crcService.GetCrc32(configChoiceBytes, 0, ConfigChoice.LengthWithoutCrc);
            configChoice.Crc32 = crc;
        }

        private ChangeMemoryMapResult WriteBufferToMemory(uint address, byte length, bool isDefaultsRestoral)
        {
            // The initial value is always replaced by one of the two branches.
            var result = ChangeMemoryMapResult.SnapCanceledByConnectionException;
            if (!isDefaultsRestoral)
            {
                result = WriteBufferToMemoryRelative(address, length);
            }
            else
            {
                result = WriteBufferToMemoryAbsolute(address, length);
            }
            return result;
        }

        /// <summary>
        /// Commits the buffer with the relative write packet. Any result other than Correct is
        /// turned into an exception, so a value that does return is Correct, or a code that
        /// ThrowExceptionWriteMemory lets pass.
        /// </summary>
        private ChangeMemoryMapResult WriteBufferToMemoryRelative(uint address, byte length)
        {
            var packet = new SnapPacket_c
            {
                Length = length,
                Address = address,
            };
            var response = SendAndRecievePacket(packet);
            if (response.Result != ChangeMemoryMapResult.Correct)
            {
                ThrowExceptionWriteMemory(response.Result);
            }

            return response.Result;
        }

        /// <summary>
        /// Same contract as the relative write, but with the absolute write packet, which is used
        /// for restorals and config choice blocks.
        /// </summary>
        private ChangeMemoryMapResult WriteBufferToMemoryAbsolute(uint address, byte length)
        {
            var packet = new SnapPacket_W
            {
                Length = length,
                Address = address,
            };
            var response = SendAndRecievePacket(packet);
            if (response.Result != ChangeMemoryMapResult.Correct)
            {
                ThrowExceptionWriteMemory(response.Result);
            }

            return response.Result;
        }

        /// <summary>
        /// Copies every parameter of the given group from updateWith into config. Only in-memory
        /// objects change; nothing is sent to the device.
        /// </summary>
        public void UpdateConfigPart(Config config, ParamGroup groupPart, Config updateWith)
        {
            foreach (var param in updateWith.GetParams(groupPart))
            {
                var newParam = updateWith.GetParam(param);
                config.SetParam(newParam);
            }
        }

        #endregion

        #region History

        /// <summary>
        /// Reads history pages from newest to oldest, handing each page to OnHistorySectorReceived.
        /// Reading stops on cancellation, on an empty page, or when the handler returns false or is
        /// missing. The page list is built from the current logical page up to the bounds and may
        /// wrap from historyEnd back to historyStart.
        /// </summary>
        public void ReadHistoryPages(string code, DeviceType device, ReadHistoryInputModel historyInputModel)
        {
            var historyStart = GetDeviceInfo(DeviceInfo.ScmdIdEfifoBegin).HexToUInt();
            var historyEnd = GetDeviceInfo(DeviceInfo.ScmdIdEfifoEnd).HexToUInt();
            // FIFO version 2 uses 4096-byte pages, and any other version uses 1024-byte pages.
            var historyPageSize = (uint)(GetDeviceInfo(DeviceInfo.ScmdIdEfifoVersion).HexToUInt() == 2 ? 4096 : 1024);
            var currentMemoryPage = GetDeviceInfo(DeviceInfo.HistoryCurrentLogicalPage).HexToUInt() - 12;
            var currentLogicalAddress = currentMemoryPage;
            var bounds = GetDeviceInfo(DeviceInfo.HistoryPagesEnd).HexToUInt() - 12;

            // An overlap means the current page lies past the bounds, so the pages to read run up
            // to historyEnd and then continue from historyStart.
            var hasOverlap = currentLogicalAddress > bounds;

            // calculate page count, two options:
            // when logical page is before the history start and after the history end pages
            var addressesTillEndOfHistory = hasOverlap ? (historyEnd - currentLogicalAddress + (bounds - historyStart)) / historyPageSize : (bounds - currentLogicalAddress) / historyPageSize;
               
            // Without overlap, a start of 0x2000, bounds of 0x3000 and 1024-byte pages give 4
            // pages. With start 0x1000, end 0x9000, current page 0x8000 and bounds 0x2000, the
            // count is (0x1000 + 0x1000) / 0x400 = 8.
            var pageCount = (int) (addressesTillEndOfHistory);
            // get progress percentage (inverse cause we start from the end
            var currentCounter = 0;

            var historyInfo = new HistoryInfo(historyStart, historyEnd, currentLogicalAddress, bounds, pageCount);
            historyInputModel.OnHistoryInfoReceived?.Invoke(historyInfo);

            var mapOfAddresses = new List<uint> { };

            // In the overlap example the loop collects 0x8000 to 0x8C00, wraps to 0x1000, clears
            // hasOverlap, collects 0x1000 to 0x1C00 and stops at 0x2000. At least one address is
            // always added, even when the current page already equals the bounds.
            while (true)
            {
                mapOfAddresses.Add(currentLogicalAddress);
                currentLogicalAddress += historyPageSize;
                if (currentLogicalAddress >= bounds && !hasOverlap)
                {
                    break;
                }
                if (currentLogicalAddress >= historyEnd)
                {
                    hasOverlap = false;
                    currentLogicalAddress = historyStart;
                }
            }

            // Page order should be descending (latest events first)
            foreach (var address in mapOfAddresses.AsEnumerable().Reverse())
            {
                // Cancel operation if we are closing tcl or changing read page
                if (historyInputModel.Token.IsCancellationRequested)
                {
                    // Returning here leaves the progress value where it was, unlike the stop
                    // below, which sets it to 100.
                    return;
                }

                // While paused the loop sleeps in 500 ms steps. A cancellation during the pause
                // ends the wait, and the page read below then sees the token and returns an empty
                // page, which stops the loop.
                while (historyInputModel.IsPaused)
                {
                    if (!historyInputModel.Token.IsCancellationRequested)
                    {
                        Thread.Sleep(500);
                        continue;
                    }
                    break;
                }

                var progress = Functions.ChangeAsPercent(currentCounter, pageCount);
                _feedback.ChangeProgressValue(progress);

                // read page
                var page = ReadHistoryLogicalPage(address, historyPageSize, code, historyInputModel.Token);
                var hasContinuedGettingMoreFromDevice = false;
                if (page.PageData != null)
                {
                    page.Device = device;
                    // A missing handler counts as a request to stop, so without
                    // OnHistorySectorReceived only the newest page is read.
                    hasContinuedGettingMoreFromDevice = historyInputModel.OnHistorySectorReceived != null && historyInputModel.OnHistorySectorReceived(page);
                }
                // A null PageData, which comes from cancellation during the page read, also ends
                // the loop here, with progress forced to 100.
                if (!hasContinuedGettingMoreFromDevice)
                {
                    _feedback.ChangeProgressValue(100);
                    break;
                }

                currentCounter++;
            }
        }

        /// <summary>
        /// Reads one history page in read-packet-sized chunks and deserializes it into a
        /// HistoryLogicalSector, keeping the raw bytes as well. On cancellation it returns a sector
        /// whose PageData is null, which the caller treats as a stop.
        /// </summary>
        private HistoryLogicalSector ReadHistoryLogicalPage(uint currentPageAddress, uint historyPageSizeInBytes,
            string code, CancellationToken token)
        {
            var dataLenght = SnapPacket_G.MaxLength;
            var receivedData = new List<byte>();
            var endMemoryPage = currentPageAddress + historyPageSizeInBytes;
            for (var addressBase = currentPageAddress; addressBase < endMemoryPage;)
            {
                if (token.IsCancellationRequested)
                {
                    return new HistoryLogicalSector { PageData = null };
                }

                var bytesLeft = endMemoryPage - addressBase;
                var len = (byte) Math.Min(dataLenght, bytesLeft);

                var config = ReadMemoryPart(addressBase, len, code);

                receivedData.AddRange(config);
                // The address always advances by the full chunk size. After a short final chunk it
                // simply passes endMemoryPage and the loop ends.
                addressBase += dataLenght;
            }
            var historyLogicalSector = _serializeService.Deserialize<HistoryLogicalSector>(receivedData.ToArray());
            historyLogicalSector.RawData = receivedData.ToArray();
            return historyLogicalSector;
        }

        #endregion

        #region Firmware

        public bool CheckFirmwareCode(string code)
        {
            // If the device accepts the u1 check, no code is needed. Otherwise the given code must
            // authorize as Admin.
            var packet = new SnapPacket_u1();
            if (SendAndRecievePacket(packet).Result)
            {
                return true;
            }

            var deviceCode = CheckCode(code);
            return deviceCode == AuthorizationType.Admin;
        }

        /// <summary>
        /// Sends the image in chunks of SnapPacket_b.MaxDataSize, using each chunk's byte offset as
        /// its address. It returns false at the first chunk the device rejects, and chunks already
        /// sent stay on the device.
        /// </summary>
        public bool SendFirmware(byte[] firmwareData)
        {
            var dataLength = SnapPacket_b.MaxDataSize;

            var firmwareLength = firmwareData.Length;
            for (var i = 0; i < firmwareLength; i += dataLength)
            {
                if (!SendFirmwarePart(i, firmwareData.Take(dataLength).ToArray()))
                {
                    return false;
                }

                // The array is shortened after each chunk so that the Take call above always reads
                // from the start.
                firmwareData = firmwareData.Skip(dataLength).ToArray();

                var progress = Functions.ChangeAsPercent(i + dataLength, firmwareLength);
                _feedback.ChangeProgressValue(progress);
            }

            return true;
        }

        public bool SwapFirmware()
        {
            var packet = new SnapPacket_u();

            return SendAndRecievePacket(packet).Result;
        }

        public string GetFirmwareReferenceKey()
        {
            // Read the reference key straight from the device
            var keyLength = (byte) GetDeviceInfo(DeviceInfo.BootloaderKeyLength).HexToUInt();
            var packet = new SnapPacket_E
            {
                Offset = 0,
                Length = keyLength
            };
            var result = SendAndRecievePacket(packet).Data;
            return new string(result);
        }

        public bool CheckFirmwareWasAccepted()
        {
            // flush packets waiting in buffer so we could collect the proper response
            _snapPacketMediator.FlushInput(new TimeSpan(0, 0, 1));

            var packet = new SnapPacket_y();

            var x = SendAndRecievePacket(packet);
            return x.Result;
        }

        private bool SendFirmwarePart(int address, byte[] data)
        {
            // Length is stored as a short, and the address is the chunk's byte offset within the
            // firmware image.
            var packet = new SnapPacket_b
            {
                Address = address,
                Length = (short) data.Length,
                Data = data
            };

            return SendAndRecievePacket(packet).Result;
        }
        #endregion

        #region Keeloq

        public bool RemoveRemoteDevice(byte id)
        {
            var packet = new SnapPacket_Kdk {Id = id};
            return SendAndRecievePacket(packet).Result;
        }

        public bool RemoveAllRemoteDevices()
        {
            var packet = new SnapPacket_Kek();
            return SendAndRecievePacket(packet).Result;
        }

        public ICollection<int> GetRemoteDeviceIds()
        {
            var packet = new SnapPacket_Kvk();
            return SendAndRecievePacket(packet).RemoteDeviceIds;
        }

        public bool AddRemoteDevice(WirelessDeviceBase wirelessDeviceBase)
        {
            var packet = new SnapPacket_Kak {WirelessDevice = wirelessDeviceBase};
            return SendAndRecievePacket(packet).Result;
        }

        public WirelessDeviceBase GetRemoteDevice(int id)
        {
            var packet = new SnapPacket_Kik {Id = id};
            var result = SendAndRecievePacket(packet);

            // The character '1' marks success. Any other code is mapped by
            // ThrowExceptionGetDeviceResult, which always throws, so the return below is reached
            // only after success.
            if (result.ResultCode != '1')
            {
                ThrowExceptionGetDeviceResult(result.ResultCode);
            }

            return result.WirelessDevice;
        }

        public ICollection<WirelessDeviceBase> GetAllRemoteDevices()
        {
            var packet = new SnapPacket_Klk();

            return SendAndRecievePacket(packet).WirelessDevices;
        }

        #endregion

        #region SmartPlugs

        public ICollection<uint> GetWirelessDevicesIds()
        {
            var packet = new SnapPacket_Kvd();
            return SendAndRecievePacket(packet).WirelessDeviceIds;
        }

        public void AddWirelessDevice(WirelessDeviceBase wirelessDeviceBase)
        {
            var packet = new SnapPacket_Kad {WirelessDevice = wirelessDeviceBase};
            var result = SendAndRecievePacket(packet);
            if (!result.Result)
            {
                // ThrowExceptionFNISTECResult always throws, so a failed add never returns
                // normally.
                ThrowExceptionFNISTECResult(result.ErrorCode);
            }
        }

        public WirelessDeviceBase GetWirelessDevice(uint id)
        {
            var packet = new SnapPacket_Kid {Id = id};
            var result = SendAndRecievePacket(packet);

            if (result.ResultCode != '1')
            {
                ThrowExceptionGetDeviceResult(result.ResultCode);
            }

            return result.WirelessDevice;
        }

        public void RemoveDetector(byte id)
        {
            var packet = new SnapPacket_Kdd {Id = id};
            var result = SendAndRecievePacket(packet);
            if (!result.Result)
            {
                // Removal failures use the get-device error mapping with the reply's ErrorCode,
                // not the FNISTEC mapping used by the add and remove-all calls.
                ThrowExceptionGetDeviceResult(result.ErrorCode);
            }
        }

        public void RemoveAllWirelessDevices()
        {
            var packet = new SnapPacket_Ked();
            var result = SendAndRecievePacket(packet);
            if (!result.Result)
            {
                ThrowExceptionFNISTECResult(result.ErrorCode);
            }
        }

        public ICollection<WirelessDeviceBase> GetAllWirelessDevices()
        {
            var packet = new SnapPacket_Kld();

            return SendAndRecievePacket(packet).WirelessDevices;
        }

        #endregion

        #region Users

        public void RemoveAllUsers(string code)
        {
            // User number 0 addresses all users. RemoveUser never sends 0, so only this method
            // issues the remove-all form.
            var packet = new SnapPacket_jd {UserNumber = 0, Code = code};

            SendAndRecievePacket(packet);
        }

        public void RemoveUser(string code, byte userNumber)
        {
            // userNumber is a byte, so this test only catches 0, and the call then returns without
            // contacting the device.
            if (userNumber <= 0)
            {
                return;
            }

            var packet = new SnapPacket_jd {UserNumber = userNumber, Code = code};

            SendAndRecievePacket(packet);
        }

        public void AddUser(string code, User user)
        {
            var packet = new SnapPacket_js {Code = code, User = user};

            var result = SendAndRecievePacket(packet);
            // ThrowUserException always throws, mapping the reply's error character to a
            // UserException message.
            if (!result.Result)
            {
                ThrowUserException(result.ErrorCode);
            }
        }

        public void AddUsers(byte[] userData)
        {
            var packet = new SnapPacket_jw {Data = userData};

            SendAndRecievePacket(packet);
        }

        public ICollection<IUser> GetUsersNewCommands(string code)
        {
            var users = new List<IUser>();

            // Sends one GetUser request per id. If any of them throws, the users already collected
            // are discarded along with the exception.
            foreach (var id in this.GetUserIds())
            {
                var user = this.GetUser(code, id);
                users.Add(user);
            }

            return users;
        }

        /// <summary>
        /// The returned data is not deserializeable 
        /// </summary>
        public ICollection<byte> GetUsersData()
        {
            var packet = new SnapPacket_jr();

            // Returns the raw reply bytes unparsed, as the summary above notes.
            return SendAndRecievePacket(packet).Data;
        }

        public ICollection<byte> GetUserIds()
        {
            var packet = new SnapPacket_jv();

            return SendAndRecievePacket(packet).UserIds;
        }

        public User GetUser(string code, byte id)
        {
            var packet = new SnapPacket_jg {Id = id, Code = code};

            var result = SendAndRecievePacket(packet);

            // A missing User in the reply is treated as an error, and the reply's ErrorCode
            // selects the exception message.
            if (result.User == null)
            {
                ThrowUserException(result.ErrorCode);
            }

            return result.User;
        }

        #endregion

        #region Sirens

        public ICollection<int> GetSirenIds()
        {
            var packet = new SnapPacket_Kvs();
            return SendAndRecievePacket(packet).WirelessDeviceIds;
        }

        public void AddSiren(WirelessDeviceBase wirelessDeviceBase)
        {
            var packet = new SnapPacket_Kas {WirelessDevice = wirelessDeviceBase};
            var result = SendAndRecievePacket(packet);
            if (!result.Result)
            {
                ThrowExceptionFNISTECResult(result.ErrorCode);
            }
        }

        public WirelessDeviceBase GetSiren(int id)
        {
            var packet = new SnapPacket_Kis {Id = id};
            var result = SendAndRecievePacket(packet);

            if (result.ResultCode != '1')
            {
                ThrowExceptionGetDeviceResult(result.ResultCode);
            }

            return result.WirelessDevice;
        }

        public void RemoveSiren(byte id)
        {
            var packet = new SnapPacket_Kds {Id = id};
            var result = SendAndRecievePacket(packet);
            if (!result.Result)
            {
                ThrowExceptionGetDeviceResult(result.ErrorCode);
            }
        }

        public void RemoveAllSirens()
        {
            var packet = new SnapPacket_Kes();
            var result = SendAndRecievePacket(packet);
            if (!result.Result)
            {
                ThrowExceptionFNISTECResult(result.ErrorCode);
            }
        }

        #endregion

        #region SmartTags

        public ICollection<uint> GetSmartTagIds()
        {
            var packet = new SnapPacket_Kvt();
            return SendAndRecievePacket(packet).WirelessDeviceIds;
        }

        public void AddSmartTag(WirelessDeviceBase wirelessDeviceBase)
        {
            var packet = new SnapPacket_Kat {WirelessDevice = wirelessDeviceBase};
            var result = SendAndRecievePacket(packet);
            if (!result.Result)
            {
                ThrowExceptionFNISTECResult(result.ErrorCode);
            }
        }

        public WirelessDeviceBase GetSmartTag(uint id)
        {
            var packet = new SnapPacket_Kit {Id = id};
            var result = SendAndRecievePacket(packet);

            if (result.ResultCode != '1')
            {
                ThrowExceptionGetDeviceResult(result.ResultCode);
            }

            return result.WirelessDevice;
        }

        public void RemoveSmartTag(byte id)
        {
            var packet = new SnapPacket_Kdt {Id = id};
            var result = SendAndRecievePacket(packet);
            if (!result.Result)
            {
                ThrowExceptionGetDeviceResult(result.ErrorCode);
            }
        }

        public void RemoveAllSmartTags()
        {
            var packet = new SnapPacket_Ket();
            var result = SendAndRecievePacket(packet);
            if (!result.Result)
            {
                ThrowExceptionFNISTECResult(result.ErrorCode);
            }
        }

        #endregion

        #region SnapL

        /// <summary>
        /// Get devices ids from database by <paramref name="type"/>.
        /// </summary>
        /// <param name="type">Device database group part type.</param>
        /// <param name="packetCommunicator"></param>
        /// <returns>list of device ids</returns>
        public ICollection<uint> GetDevicesIds(SnapL_DeviceType type,
            Func<SnapPacket_LL, SnapPacket_LL> packetCommunicator)
        {
            // Pages through the device database. Each request carries the last id received so far,
            // and the loop continues until a 0 id arrives or three replies in a row bring nothing
            // new. Sending is done by the caller's packetCommunicator, not by this service's retry
            // logic.
            var packet = new SnapPacket_LL() {DeviceType = type};
            var ids = new List<uint>();
            var lastIds = new uint[] { };
            const int repeatCount = 3;
            // Number of consecutive repetitions of lastIds with no new device received.
            var failCount = 0;
                
            // Device always sends zeroes so make sure at least one zero is received
            while (!ids.Contains(0))
            {
                if (failCount == repeatCount)
                {
                    break;
                }
                // For example, the first request sends 0 and gets [5, 7, 9]. The second sends 9
                // and gets [11, 0]. The 0 ends the loop, and the result is [5, 7, 9, 11].
                packet.SendingDeviceId = ids.Any() ? ids.Last() : 0u;
                var tempPacket = packetCommunicator.Invoke(packet);
                if (!tempPacket.Result)
                {
                    ThrowExceptionFNISTECResult(SnapEnumParser.SnapErrorAsChar(tempPacket.ErrorCode));
                }
                ids.AddRange(tempPacket.DevicesIds);
                    
                // failCount resets whenever DifferenceWith finds any element in this reply that it
                // does not report for the previous reply. Three such empty comparisons in a row
                // end the loop without a 0.
                if (tempPacket.DevicesIds.DifferenceWith(lastIds).Any())
                {
                    failCount = 0;
                }
                else
                {
                    failCount++;
                }
                    
                lastIds = tempPacket.DevicesIds;
            }

            // Remove all zeroes, on the end will be only one left.
            ids.RemoveAll(e => e == 0);
            // Remove all duplicates.
            ids = ids.Distinct().ToList();

            // Zeros and duplicate ids have been removed, so the list holds each non-zero id once,
            // in the order first received.
            return ids;
        }

        /// <summary>
        /// Reads one device's sections with an LR request. Only the first attempt sends; later
        /// attempts just read another reply, because a split reply can leave its second half still
        /// waiting. Error counts from the send are added to retriesCount, which leaves fewer
        /// read-only retries.
        /// </summary>
        public ICollection<SectionValue> GetDeviceData(uint id, out uint serial, int? mode = null)
        {
            var packet = new SnapPacket_LR() { DevicesToReadIds = new uint[] {id}, Mode = mode };

            ICollection<SectionValue> sectionValues = new List<SectionValue>();
            serial = 0;

            const int maxRetries = 3;
            for (var retriesCount = 0; retriesCount < maxRetries; retriesCount++)
            {
                SnapPacket_LR resultPacket;
                try
                {
                    if (retriesCount == 0)
                    {
                        resultPacket = SendAndRecievePacket(packet, out var errorsCaught);
                        retriesCount += errorsCaught;
                    }
                    else
                    {
                        // The timestamp is the current time, so the mediator looks for a reply
                        // arriving from now on, within its normal read timeout.
                        resultPacket = _snapPacketMediator.ReceivePacket<SnapPacket_LR>(
                            SnapPacketMediator.SnapPacketMediator.TimeoutReadingSpan, DateTime.Now);    
                    }
                    sectionValues = GetSectionsFromReadPacket(resultPacket, id, out serial);
                } 
                catch (WirelessDeviceException e) when (e.InnerException is FormatException)
                {
                    // Sometimes device sends LR packet split in two parts, if that happens retry.
                    if (retriesCount + 1 >= maxRetries)
                    {
                        throw ;
                    }
                    continue;
                }

                break;
            }

            return sectionValues;
        }

        /// <summary>
        /// Get smart device's Advanced mode data from via SnapL.
        /// </summary>
        /// <param name="id">Smart device id.</param>
        /// <param name="valuesIds">List of device's values ids.</param>
        /// <param name="serial">Device serial number.</param>
        /// <returns>List of sections received.</returns>
        /// <exception cref="WirelessDeviceException"></exception>
        /// <exception cref="SnapException"></exception>
        public ICollection<SectionValue> GetDeviceSmartAdvancedData(uint id, ICollection<int> valuesIds, out uint serial)
        {
            const int maxRetries = 3;
            // For value ids {3, 7} the request text is "c3,c7".
            var values = string.Join(",", valuesIds.Select(i => $"c{i}"));
            var packet = new SnapPacket_LC(values) { SendingId = (int) id };
            serial = 0;
            ICollection<SectionValue> sections = new List<SectionValue>();
            for (var retriesCount = 0; retriesCount < maxRetries; retriesCount++)
            {
                SnapPacket_LC receivedPacket;
                try
                {
                    if (retriesCount == 0)
                    {
                        receivedPacket = SendAndRecievePacket(packet, out var errorsCaught);
                        retriesCount += errorsCaught;
                    }
                    else
                    { 
                        receivedPacket = _snapPacketMediator.ReceivePacket<SnapPacket_LC>(
                            SnapPacketMediator.SnapPacketMediator.TimeoutReadingSpan, DateTime.Now);
                    }
                    
                    // The LC reply is re-parsed as an LR packet, so it goes through the same
                    // result, serial and id checks as GetDeviceData.
                    sections = GetSectionsFromReadPacketC(receivedPacket, id, out serial);
                }
                catch (WirelessDeviceException e) when (e.InnerException is FormatException)
                {
                    // Sometimes device sends LR packet split in two parts, if that happens retry.
                    if (retriesCount + 1 >= maxRetries)
                    {
                        throw ;
                    }
                    continue;
                }
                break;
            }

            return sections;
        }

        public SnapPacket_LW GetWritePacketFromSections(ICollection<SectionValue> sections, int id)
        {
            // Each section serializes itself, and the results are joined with commas into the
            // single data string of the write packet.
            var deviceData = string.Join(",", sections.Select(s => s.Serialize()));

            var packet = new SnapPacket_LW
            {
                WritingId = id,
                SendingData = deviceData
            };
            _logger.Info($"serializing device: LW{id}:{deviceData}");

            return packet;
        }

        /// <summary>
        /// Get sections from the response to a smart (wireless) device read command.
        /// </summary>
        /// <param name="packet">Received packet.</param>
        /// <param name="id">Smart device id.</param>
        /// <param name="serial">Smart device serial number.</param>
        /// <returns>List of sections received.</returns>
        /// <exception cref="WirelessDeviceException"></exception>
        public ICollection<SectionValue> GetSectionsFromReadPacketC(SnapPacket_LC packet, uint id, out uint serial)
        {
            // The LC payload is wrapped in an LR packet so that both read commands share one
            // section parser.
            var packetR = new SnapPacket_LR(packet.Data);
            return GetSectionsFromReadPacket(packetR, id, out serial);
        }
        public ICollection<SectionValue> GetSectionsFromReadPacket(SnapPacket_LR packet, uint id, out uint serial)
        {
            serial = 0;
            // A failed reply is mapped through its error character, and that mapping always
            // throws.
            if (!packet.Result)
            {
                ThrowExceptionFNISTECResult(SnapEnumParser.SnapErrorAsChar(packet.ErrorCode));
            }

            _logger.Info("deserializing device: " + packet.Data);
            var sections = _snapParserService.GetSections(packet.Data);

            // A reply with no sections is reported as a wrong command format ('C').
            if (sections.Count == 0)
            {
                ThrowExceptionFNISTECResult('C');
            }

            // Any id of 1000 or more takes this branch. All sections are parsed, including the
            // first one, and no serial or id check is made against a serial section.
            if (id >= 10000 || id >= 1000 || id >= 2000)
            {
                var atcSections = sections.Select(s => _snapParserService.GetSection(s)).ToList();

                var lastVal = atcSections.First().Values.Last();
                // The last value of the first section selects the diagnostic type. For example,
                // 2500 adds atcCBaseDiagnostic and 12000 adds atcABaseDiagnostic. Values below
                // 1000 add nothing, and serial stays 0.
                if (lastVal is int diagn)
                {
                    if (diagn >= 10000)
                    {
                        atcSections.Add(new SectionValue(SectionType.atcABaseDiagnostic, diagn));
                        serial = id;
                    }
                    else if (diagn >= 2000)
                    {
                        atcSections.Add(new SectionValue(SectionType.atcCBaseDiagnostic, diagn));
                        serial = id;
                    }
                    else if (diagn >= 1000)
                    {
                        atcSections.Add(new SectionValue(SectionType.atcHBaseDiagnostic, diagn));
                        serial = id;
                    }
                }
                
                return atcSections;
            }
            // For other ids the first section must be the serial section, holding the serial in
            // Values[0] and the responding device id in Values[1].
            var serialSection = _snapParserService.GetSection(sections.First());
            if (serialSection.Type == SectionType.SerialNumber)
            {
                serial = (uint) (int) serialSection.Values[0];

                var responseDeviceId = (int) serialSection.Values[1];
                if (responseDeviceId != id)
                {
                    // The inner FormatException is what makes GetDeviceData and
                    // GetDeviceSmartAdvancedData read another reply instead of failing at once.
                    throw new WirelessDeviceException(Resource.WrongCommandFormat, new FormatException());
                }
            }
            else if (serialSection.Type == SectionType.Unknown)
            {
                // An unrecognised first section yields null, not an empty list, so callers of the
                // read methods can receive null.
                return null;
            }
            else
            {
                ThrowExceptionFNISTECResult('C');
            }

            // The serial section is skipped, so only the device's own sections are returned.
            var deviceSections = sections.Skip(1).Select(s => _snapParserService.GetSection(s)).ToList();

            return deviceSections;
        }

        public void SwitchMode(SnapL_ControlPanelMode mode, SnapL_DeviceType deviceType)
        {
            SnapPacket_L resultPacket;
            // Each mode maps to its own request packet. DetectNext sends an Lr request with
            // DeviceId 0, and any unlisted mode sends Ln. The reply is checked only after the
            // switch.
            switch (mode)
            {
                case SnapL_ControlPanelMode.PairUnpair:
                    var switchPacketK = new SnapPacket_La {DeviceType = deviceType};
                    resultPacket = SendAndRecievePacket(switchPacketK);
                    break;
                case SnapL_ControlPanelMode.PairSmart:
                    var switchPacketP = new SnapPacket_Lp {DeviceType = deviceType};
                    resultPacket = SendAndRecievePacket(switchPacketP);
                    break;
                case SnapL_ControlPanelMode.UnpairSmart:
                    var switchPacketD = new SnapPacket_Lu {DeviceType = deviceType};
                    resultPacket = SendAndRecievePacket(switchPacketD);
                    break;
                case SnapL_ControlPanelMode.Detect:
                    var switchPacketO = new SnapPacket_Ld {DeviceType = deviceType};
                    resultPacket = SendAndRecievePacket(switchPacketO);
                    break;
                case SnapL_ControlPanelMode.DetectNext:
                    var switchPacketIc = new SnapPacket_Lr { DeviceType = deviceType, DeviceId = 0};
                    resultPacket = SendAndRecievePacket(switchPacketIc);
                    break;
                default:
                    var switchPacketN = new SnapPacket_Ln();
                    resultPacket = SendAndRecievePacket(switchPacketN);
                    break;
            }
            CheckSnapLPacketResult(resultPacket);
        }

        public void RemoveDevices(SnapL_DeviceType group)
        {
            var packet = new SnapPacket_LG {DeviceType = group};
            SnapPacket_LG resultPacket;
            // Deletion waits with the mediator's delete read timeout instead of the normal read
            // timeout, and the error count is discarded.
            resultPacket = SendAndRecievePacket(packet, SnapPacketMediator.SnapPacketMediator.TimeoutReadingDeleteSpan,
                out _);
            CheckSnapLPacketResult(resultPacket);
        }

        public SnapPacket_Lr DetectSmartDevice(int id)
        {
            var packet = new SnapPacket_Lr {DeviceId = id, DeviceType = SnapL_DeviceType.DEVICE_Z};
            var result = SendAndRecievePacket(packet);
            // A failed result that still carries data is returned to the caller. The method throws
            // only when the reply has neither success nor data.
            if (!result.Result && string.IsNullOrEmpty(result.Data))
            {
                ThrowExceptionFNISTECResult(SnapEnumParser.SnapErrorAsChar(result.ErrorCode));
            }

            return result;
        }

        public void WriteDeviceSnapL(SnapPacket_LW writePacket)
        {
            var resultPacket = SendAndRecievePacket(writePacket);
            try
            {
                // Only DeviceDatabaseException ('F' or 'E') triggers the LF packet. If LF
                // succeeds, the error is swallowed; if LF fails, the original exception is
                // rethrown. Wireless-device errors propagate without LF.
                CheckSnapLPacketResult(resultPacket);
            }
            catch (DeviceDatabaseException)
            {
                var packetF = new SnapPacket_LF();

                // if any error appears go back to main mode by sending SnapPacket_LF
                if (!SendAndRecievePacket(packetF).Result) throw;
            }
        }

        public void CheckSnapLPacketResult(SnapPacket_L packet)
        {
            if (!packet.Result)
            {
                ThrowExceptionFNISTECResult(SnapEnumParser.SnapErrorAsChar(packet.ErrorCode));
            }
        }

        public SnapPacket_LW GetWritePacketForWirelessInput(IWirelessInput device, int id)
        {
            return GetWritePacketFromSections(device.SnapLSections, id);
        }

        public SnapPacket_LW GetWritePacketForWirelessOutput(ICpxWirelessOutput device, int id)
        {
            return GetWritePacketFromSections(device.SnapLSections, id);
        }

        public SnapPacket_LW GetWritePacketForSmartTag(ISmartTag device, int id)
        {
            return GetWritePacketFromSections(device.SnapLSections, id);
        }

        public SnapPacket_LW GetWritePacketForRemoteController(IRemoteController device, int id)
        {
            return GetWritePacketFromSections(device.SnapLSections, id);
        }

        public SnapPacket_LW GetWritePacketForSmartDevice(ICollection<SectionValue> deviceSections)
        {
            // The device id comes from the atcABaseDiagnostic section, or is
            // SmartDevice.SerialNumberMin when that section is absent.
            var id = SectionValue.GetValueIfAny(deviceSections, SectionType.atcABaseDiagnostic, SmartDevice.SerialNumberMin);
            return GetWritePacketFromSections(deviceSections, id);
        }

        #endregion

        #region Exceptions

        /// <summary>
        /// Every branch throws, so callers treat a call to this method as the end of their own
        /// flow. Unlisted characters give UnknownError.
        /// </summary>
        private void ThrowUserException(char errorCode)
        {
            switch (errorCode)
            {
                case '0':
                    throw new UserException(Resource.MemoryError);
                case 'a':
                    throw new UserException(Resource.WrongPinCode);
                case 'p':
                    throw new UserException(Resource.WrongUserCode);
                case 'f':
                    throw new UserException(Resource.WrongCommandFormat);
                default:
                    throw new UserException(Resource.UnknownError);
            }
        }

        /// <summary>
        /// Always throws a WirelessDeviceException. The character '0', 'u' or 'f' picks a specific
        /// message, and any other character gives UnknownError.
        /// </summary>
        private void ThrowExceptionGetDeviceResult(char errorCode)
        {
            switch (errorCode)
            {
                case '0':
                    throw new WirelessDeviceException(Resource.MemoryError);
                case 'u':
                    throw new WirelessDeviceException(Resource.ThereIsNoDeviceWithThisLineNumber);
                case 'f':
                    throw new WirelessDeviceException(Resource.WrongCommandFormat);
                default:
                    throw new WirelessDeviceException(Resource.UnknownError);
            }
        }

        /// <summary>
        /// 'F' and 'E' raise DeviceDatabaseException, which WriteDeviceSnapL handles. Every other
        /// character raises WirelessDeviceException carrying the code. The method never returns
        /// normally.
        /// </summary>
        private void ThrowExceptionFNISTECResult(char errorCode)
        {
            switch (errorCode)
            {
                case 'F':
                    throw new DeviceDatabaseException(Resource.LackOfSpaceToSaveDevice);
                case 'N':
                    throw new WirelessDeviceException(Resource.ThereIsNoDeviceWithThisLineNumber, errorCode);
                case 'I':
                    throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisLineNumber, errorCode);
                case 'S':
                    throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisSerialNumber, errorCode);
                case 'T':
                    throw new WirelessDeviceException(Resource.WrongDeviceType, errorCode);
                case 'E':
                    throw new DeviceDatabaseException(Resource.FlashMemoryError);
                case 'C':
                    throw new WirelessDeviceException(Resource.WrongCommandFormat, errorCode);
                case 'R':
                    throw new WirelessDeviceException(Resource.ThereIsAlreadyDeviceWithThisRadioID, errorCode);
                case 'D':
                    throw new WirelessDeviceException(Resource.DeviceRadioConnectionFailed, errorCode);
                case 'H':
                    throw new WirelessDeviceException(Resource.NoSmartHomeZWavemodule, errorCode);
                default:
                    throw new WirelessDeviceException(Resource.UnknownError, errorCode);
            }
        }

        private void ThrowExceptionWriteMemory(ChangeMemoryMapResult result)
        {
            // Correct and any unlisted result return quietly; every listed failure throws.
            // SnapCanceledByConnectionException raises a plain Exception with no message.
            switch (result)
            {
                case ChangeMemoryMapResult.Correct:
                    return;
                case ChangeMemoryMapResult.AuthorizationError:
                    throw new DefaultsRestoralLockException(Resource.DefaultsRestoralLocked);
                case ChangeMemoryMapResult.FlashWriteError:
                    throw new DeviceMemoryException(Resource.FlashMemoryError);
                case ChangeMemoryMapResult.MemoryRangeError:
                    throw new DeviceMemoryException(Resource.MemoryError + " (m)");
                case ChangeMemoryMapResult.MemorySizeError:
                    throw new DeviceMemoryException(Resource.MemoryError + " (s)");
                case ChangeMemoryMapResult.BufferSizeError:
                    throw new DeviceMemoryException(Resource.MemoryError + " (b)");
                case ChangeMemoryMapResult.SnapCanceledByConnectionException:
                    throw new Exception();
                default:
                    return;
            }
        }

        #endregion

        private byte[] ReadMemoryPart(uint address, byte length, string code)
        {
            // The code is sent with every memory read, and the returned bytes are the reply's
            // ReceivedData as given.
            var readHeaderPacket = new SnapPacket_G
            {
                Address = address,
                Length = length,
                Code = code
            };
            return SendAndRecievePacket(readHeaderPacket).ReceivedData;
        }

        public T SendAndRecievePacket<T>(T packet) where T : SnapPacketBase
        {
            // The error count is discarded.
            return SendAndRecievePacket(packet, out var i);
        }
        public T SendAndRecievePacket<T>(T packet, out int errorsCaught) where T : SnapPacketBase
        {
            return SendAndRecievePacket(packet, SnapPacketMediator.SnapPacketMediator.TimeoutReadingSpan, out errorsCaught);
        }

        /// <summary>
        /// Sends the packet and waits for a reply that matches it, with up to three send attempts.
        /// A cancellation is rethrown at once. A SnapException caused by a FormatException reads
        /// again without resending and without using up an attempt. Any other exception resends
        /// until three attempts have failed, then rethrows.
        /// </summary>
        public T SendAndRecievePacket<T>(T packet, TimeSpan readTimeout, out int errorsCaught) where T : SnapPacketBase
        {
            const int retryCount = 3;
            T result = default;
            var skipSending = false;
            var timestamp = DateTime.Now;
            errorsCaught = 0;
            for (var i = 0; i < retryCount; i++)
            {
                try
                {
                    if (!skipSending)
                    {
                        _snapPacketMediator.SendPacket(packet, true);
                        // The timestamp marks the latest send, and ReceivePacket is given it so
                        // that the reply is looked for relative to that send, including during a
                        // read-only retry.
                        timestamp = DateTime.Now;
                    }

                    skipSending = false;
                    do
                    {
                        // Replies that do not match the sent packet, such as late replies to
                        // earlier requests, are read and dropped until a matching one arrives.
                        result = _snapPacketMediator.ReceivePacket<T>(readTimeout, timestamp);
                    } while (!result.MatchesSentPacket(packet));
                }
                catch (OperationCanceledException)
                {
                    errorsCaught = i;
                    // dont retry if the operation was stop by the user
                    throw;
                }
                catch (SnapException e)
                when(e.InnerException is FormatException)
                {
                    // Sometimes device sends broken packets, reading again should mostly fix this behavior.
                    skipSending = true;
                    // errorsCaught takes the current attempt index, and the decrement cancels the
                    // loop's increment. The next pass therefore reuses the same attempt number and
                    // only reads, because skipSending is true.
                    errorsCaught = i--;
                    if (i + 1 >= retryCount)
                    {
                        throw;
                    }

                    continue;
                }
                catch (Exception)
                {
                    // For example, a timeout on the first send followed by a good second exchange
                    // leaves errorsCaught at 1. The callers in the SnapL region add this to their
                    // own retry counters.
                    errorsCaught = i + 1;
                    if (i + 1 >= retryCount)
                        throw;
                    continue;
                }
                break;
            }

            return result;
        }

        /// <summary>
        /// Writes the data in ww chunks at increasing ushort offsets and then sends ws to finish
        /// the sector. It returns false at the first rejected chunk, without sending the finish
        /// packet.
        /// </summary>
        public bool WriteSector(byte index, byte[] data)
        {
            var dataLength = SnapPacket_ww.MaxDataSize;
            var packetLength = data.Length;
            for (ushort i = 0; i < packetLength; i = (ushort) (i + dataLength))
            {
                if (!WriteSectorPart(index, i, data.Take(dataLength).ToArray()))
                {
                    return false;
                }

                data = data.Skip(dataLength).ToArray();
            }

            // Finish writing
            var packet = new SnapPacket_ws { Index = index };
            return SendAndRecievePacket(packet).Result;
        }

        public byte[] ReadSector(byte index)
        {
            var header = ReadSectorHeader(index);
            // A missing header or one in the Clear stage means there is nothing to read, and null
            // is returned without further requests.
            if (header == null || header.Stage == MultiDataHeader.StageMark.Clear)
            {
                // Queried sector is empty
                return null;
            }

            var dataLength = SnapPacket_wr.MaxDataSize;
            // The total includes the header, which is read again at offset 0. For example, with a
            // chunk size of 128 and a total of 300 bytes, the reads are 128, 128 and 44 bytes at
            // offsets 0, 128 and 256.
            var packetLength = header.DataLength + MultiDataHeader.SizeWithoutPartsDesc;
            var bytes = new List<byte>();
            for (ushort i = 0; i < packetLength; i = (ushort) (i + dataLength))
            {
                var length = (byte) Math.Min(dataLength, packetLength - i);
                var data = ReadSectorPart(index, i, length);
                // A failed chunk discards everything read so far, so the caller gets either the
                // whole sector or null.
                if (data == null)
                {
                    // Something gone wrong
                    return null;
                }

                bytes.AddRange(data);
            }

            return bytes.ToArray();
        }

        public bool ClearSector(byte index)
        {
            // Clear selected sector on SD card
            var packet = new SnapPacket_wf { Index = index };
            // Only the Index is set, so a single sector is cleared. ClearAllSectors sets ClearAll
            // instead.
            return SendAndRecievePacket(packet).Result;
        }

        public bool ClearAllSectors()
        {
            // Clear the entire SD card (all sectors)
            var packet = new SnapPacket_wf { ClearAll = true };
            return SendAndRecievePacket(packet).Result;
        }

        public bool RunScene(string sceneName)
        {
            // The scene is addressed by name, and the reply's Result flag is returned.
            var packet = new SnapPacket_wx { SceneName = sceneName };
            return SendAndRecievePacket(packet).Result;
        }

        private bool WriteSectorPart(byte index, ushort offset, byte[] data)
        {
            // Sending chunk of data via snap
            var packet = new SnapPacket_ww
            {
                Index = index,
                Offset = offset,
                Length = (byte) data.Length,
                Data = data
            };

            return SendAndRecievePacket(packet).Result;
        }

        private MultiDataHeader ReadSectorHeader(byte index)
        {
            // First thing when reading sectors is to query the header part which contains MultiDataHeader
            var bytes = ReadSectorPart(index, 0, (byte) MultiDataHeader.SizeWithoutPartsDesc);
            if (bytes == null)
            {
                // Sector not exists
                return null;
            }

            return _serializeService.Deserialize<MultiDataHeader>(bytes, true, false);
        }

        private byte[] ReadSectorPart(byte index, ushort offset, byte length)
        {
            // Request a chunk of data from the device
            var packet = new SnapPacket_wr
            {
                Index = index,
                Offset = offset,
                Length = length
            };

            // Callers treat a null ResultData as a missing sector or a failed read.
            return SendAndRecievePacket(packet).ResultData;
        }

        public MultiDataInfo GetSectorsInfo()
        {
            // Query device for information about sectors (descriptions and data lengths)
            var packet = new SnapPacket_wi();
            // The reply's Result here is a MultiDataInfo object, not a success flag.
            return SendAndRecievePacket(packet).Result;
        }
    }
}
