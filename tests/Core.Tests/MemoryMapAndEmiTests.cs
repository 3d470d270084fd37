using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Exceptions;
using GaltaLio.Models.Emi;
using GaltaLio.Services;
using Xunit;

namespace Core.Tests
{
    public class MemoryMapAndEmiTests
    {
        private readonly CrcService _crc = new CrcService();
        private readonly CryptographyService _cryptography = new CryptographyService();
        private readonly MemoryMapService _memoryMap;

        public MemoryMapAndEmiTests()
        {
            _memoryMap = new MemoryMapService(new BinarySerializeService(), _cryptography, _crc);
        }

        private static Config SmallConfig()
        {
            var config = new Config();
            config.SetParam(new CpxDeviceType { Type = DeviceType.CPX200NB });
            config.SetParam(new CpxInputDelay(10) { Value = 3000 });
            return config;
        }

        private static uint InputDelay(Config config) => ((DwordParam)config.GetParam(new CpxInputDelay(10))).Value;

        [Fact]
        public void MemoryMapReadsBackWhatItWrote()
        {
            var bytes = _memoryMap.Serialize(SmallConfig());
            var read = _memoryMap.Deserialize(bytes, true);

            Assert.Equal(DeviceType.CPX200NB, read.DeviceType);
            Assert.Equal(3000u, InputDelay(read));
        }

        // A string setting lies in the image as the device reads it: its text, then 0, then the padding.
        [Fact]
        public void StringSettingIsWrittenTextFirst()
        {
            var config = SmallConfig();
            config.SetParam(new CpxInstallerCode { Value = "1234" });
            var bytes = _memoryMap.Serialize(config);
            var begin = (int)_memoryMap.Deserialize(bytes, true).ConfigHeader.SectionRanges.ElementAt((int)ParamType.Str8).Begin;

            Assert.Equal(new byte[] { (byte)'1', (byte)'2', (byte)'3', (byte)'4', 0 }, bytes.Skip(begin + 8).Take(5));
        }

        [Fact]
        public void MemoryMapWithAChangedByteFailsItsCrc()
        {
            var bytes = _memoryMap.Serialize(SmallConfig());
            bytes[bytes.Length - 1] ^= 0x01;
            Assert.Throws<WrongCrcException>(() => _memoryMap.Deserialize(bytes, true));
        }

        [Fact]
        public void EmiFileReadsBackItsHeaderAndConfiguration()
        {
            var emi = new EmiService(_memoryMap, null, _cryptography, new WirelessDeviceService(null), new SmartDeviceService(null), new UserService(null, _crc, _cryptography), _crc);
            var file = emi.Serialize(new EmiConfigInputModel
            {
                Config = SmallConfig(),
                Type = "CPX200NB",
                Firmware = "1.0",
                SerialNumber = "123",
                Users = new List<User>(),
                WirelessDevices = new List<WirelessDevice>(),
                SmartDevices = new List<SmartDevice>(),
            });

            var read = emi.Deserialize(file);
            Assert.Equal("123", read.Header.SerialNumber);
            Assert.Equal(3000u, InputDelay(read.Config));
        }
    }
}
