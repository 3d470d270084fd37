using System.Collections.Generic;

namespace GaltaLio.Services
{
    /// <summary>
    /// CRC helpers over byte sequences of 8, 16 and 32 bits.
    /// </summary>
    public interface ICrcService
    {
        bool CheckCrc8(IEnumerable<byte> data, byte crc8);

        byte GetCrc8(IEnumerable<byte> data);

        bool CheckCrc16(IEnumerable<byte> data, ushort crc16);

        ushort GetCrc16(IEnumerable<byte> data);

        bool CheckCrc32(IEnumerable<byte> data, uint crc32);

        /// <summary>
        /// length -1 means up to the end of the data; the configuration upload passes offset 4 so
        /// the first four bytes, which later receive the CRC, are left out.
        /// </summary>
        uint GetCrc32(IEnumerable<byte> data, int offset = 0, int length = -1);
    }
}
