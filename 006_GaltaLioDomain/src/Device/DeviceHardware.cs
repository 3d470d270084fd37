/*
 * Decodes four raw hardware identification words into model fields and capability flags, and
 * carries the per-model data that a device description attaches to them. SetHardware, called
 * directly or through the four-argument constructor, only stores the words. Every decoded property
 * is recomputed from those fields on each read, so a later SetHardware call changes all of them
 * together. Model classes fill MemorySize, RecvBufferSize, BuiltInModules and Matches, and Matches
 * is then called with another, decoded instance to test whether its bits fit that model.
 */
using System;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Device
{
    public class DeviceHardware
    {
        private uint _prodId;
        private uint _prodVer;
        private uint _softModules;
        private uint _flash;
        public uint MemorySize;
        /// <summary>
        /// Bits 20–25 of the product id: for example, 0x00100000 &gt;&gt; 20 = 1, and masking with
        /// 0x3F gives Family 1.
        /// </summary>
        public ushort Family => (ushort)((_prodId >> 20) & 0x3F);
        public ushort Model => (ushort)((_prodId >> 26) & 0x3F);
        /// <summary>
        /// The 24-bit mask is followed by a ushort cast, so only bits 0–15 remain; the Has* flags
        /// below test bits within that range.
        /// </summary>
        public ushort Modules => (ushort)(_prodId & 0x00FFFFFF);
        public DeviceModem Modem => (DeviceModem)((_prodVer >> 24) & 0x0F);
        public byte Partitions => (byte)((_prodVer >> 16) & 0xFF);
        public byte Outputs => (byte)((_prodVer >> 8) & 0xFF);
        public byte Inputs => (byte)((_prodVer >> 0) & 0xFF);
        public bool HasDTMF => (Modules & 0x02) != 0;
        public bool HasDialer => (Modules & 0x10) != 0;
        public bool HasRS232 => (Modules & 0x01) != 0;
        public bool HasISM => (Modules & 0x0400) != 0;
        public bool HasRingerModule => (Modules & 0x1000) != 0;
        public bool HasSmartConnector => (Modules & 0x2000) != 0;
        public bool HasBidirectionalIO => (Modules & 0x4000) != 0;
        public bool ServerDisabled => (_softModules & 0x4) != 0;
        public bool DialerDisabled => (_softModules & 0x8) != 0;
        public bool DownloadingEnabled => (_softModules & 0x200) != 0;
        public bool BatterySupervisorDisable => (_softModules & 0x40000) != 0;
        public bool FingerPrintDisabled => (_softModules & 0x2000) != 0;
        public bool RFIDEnabled => (_softModules & 0x4000) != 0;
        public bool HasPlatformCBasedModule => (_softModules & 0x8000) != 0;
        public bool GpsDisabled => (_softModules & 0x1000) != 0;
        public bool HasLowCurrentModule => (_softModules & 0x20000) != 0;
        public uint Flash => _flash;
        public uint RecvBufferSize = 256;
        public DeviceModule[] BuiltInModules = new DeviceModule[] { };
        /// <summary>
        /// Without a model-specific predicate, no hardware is ever matched.
        /// </summary>
        public Func<DeviceHardware, bool> Matches = hw => false;
        public DeviceHardware()
        {
        }
        public DeviceHardware(uint prodId, uint prodVer, uint softModules, uint flash)
        {
            SetHardware(prodId, prodVer, softModules, flash);
        }
        public void SetHardware(uint prodId, uint prodVer, uint softModules, uint flash)
        {
            _prodId = prodId;
            _prodVer = prodVer;
            _softModules = softModules;
            _flash = flash;
        }
    }
}
