using System;
using System.Linq;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    /// <summary>
    /// Serializes the configuration, encodes it by the unit's serial number, puts the CRC32 of
    /// bytes 4 on big-endian in front and sends it in frames of the unit's buffer size; the last
    /// frame carries the end flag, on which the unit takes the new map.
    /// </summary>
    public class StepSendConfiguration : OsmCommandClientOperation
    {
        private readonly OsmCommandClientOperationInterface _osmClient;
        private readonly OsmDeviceConnection _gprs;
        private readonly Config _config;

        public StepSendConfiguration(OsmCommandClientOperationInterface client, OsmDeviceConnection gprs, Config config)
        {
            _osmClient = client;
            _gprs = gprs;
            _config = config;
        }

        public void Run()
        {
            var cryptographyService = new CryptographyService();
            var crcService = new CrcService();
            var memoryMapService = new MemoryMapService(new BinarySerializeService(), cryptographyService, crcService);

            uint serial;
            uint.TryParse(_gprs.SerialNumber, out serial);
            byte[] memory = cryptographyService.EncodeMemoryMap(memoryMapService.Serialize(_config), serial);
            Functions.ReplaceArrayContent(memory, BitConverter.GetBytes(crcService.GetCrc32(memory, 4)).Reverse().ToArray(), 0);

            new StepSendFirmware().SendFrames(_osmClient, memory, _osmClient.CommandBuilder.SetDataConfiguration, "memory");
        }
    }
}
