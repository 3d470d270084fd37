using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Services
{
    /// <summary>
    /// The SNAP header sends HDB1 0x30, error detection method 3: the 8-bit CRC x^8+x^5+x^4+1,
    /// bit-reversed, from 0. The 16-bit CRC is CCITT x^16+x^12+x^5+1 from 0, and the 32-bit CRC of
    /// the memory map, EMI and history is the IEEE 802.3 one (reversed 0xEDB88320, init and final
    /// XOR 0xFFFFFFFF).
    /// </summary>
    public class CrcService : ICrcService
    {
        public bool CheckCrc8(IEnumerable<byte> data, byte crc8)
        {
            return GetCrc8(data) == crc8;
        }

        public byte GetCrc8(IEnumerable<byte> data)
        {
            byte crc = 0;
            foreach (byte b in data)
            {
                crc ^= b;
                for (int i = 0; i < 8; i++)
                {
                    crc = (byte)((crc & 0x01) != 0 ? (crc >> 1) ^ 0x8C : crc >> 1);
                }
            }
            return crc;
        }

        public bool CheckCrc16(IEnumerable<byte> data, ushort crc16)
        {
            return GetCrc16(data) == crc16;
        }

        public ushort GetCrc16(IEnumerable<byte> data)
        {
            ushort crc = 0;
            foreach (byte b in data)
            {
                crc ^= (ushort)(b << 8);
                for (int i = 0; i < 8; i++)
                {
                    crc = (ushort)((crc & 0x8000) != 0 ? (crc << 1) ^ 0x1021 : crc << 1);
                }
            }
            return crc;
        }

        public bool CheckCrc32(IEnumerable<byte> data, uint crc32)
        {
            return GetCrc32(data) == crc32;
        }

        public uint GetCrc32(IEnumerable<byte> data, int offset = 0, int length = -1)
        {
            var bytes = data.Skip(offset);
            if (length >= 0)
            {
                bytes = bytes.Take(length);
            }

            uint crc = 0xFFFFFFFF;
            foreach (byte b in bytes)
            {
                crc ^= b;
                for (int i = 0; i < 8; i++)
                {
                    crc = (crc & 1) != 0 ? (crc >> 1) ^ 0xEDB88320 : crc >> 1;
                }
            }
            return ~crc;
        }
    }
}
