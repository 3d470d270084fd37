using System.IO;

namespace GaltaLio.Utils.BinaryReadersWriters
{
    /// <summary>
    /// Little-endian writer whose strings always end with a zero byte.
    /// </summary>
    public class BinaryWriterStringWithZero : BinaryWriterString
    {
        public BinaryWriterStringWithZero(Stream output) : base(output, true)
        {
        }
    }
}
