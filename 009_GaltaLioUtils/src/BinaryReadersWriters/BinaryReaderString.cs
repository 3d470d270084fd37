using System.Collections.Generic;
using System.IO;
using System.Text;

namespace GaltaLio.Utils.BinaryReadersWriters
{
    /// <summary>
    /// Reads strings as UTF-8 bytes up to a zero byte (or the end of the stream), with no length prefix.
    /// </summary>
    public class BinaryReaderString : BinaryReader
    {
        public BinaryReaderString(Stream input) : base(input, Encoding.UTF8)
        {
        }

        public override string ReadString()
        {
            var bytes = new List<byte>();
            int b;
            while ((b = BaseStream.ReadByte()) > 0)
            {
                bytes.Add((byte)b);
            }
            return Encoding.UTF8.GetString(bytes.ToArray());
        }
    }
}
