using System.IO;
using System.Text;

namespace GaltaLio.Utils.BinaryReadersWriters
{
    /// <summary>
    /// Writes strings as their UTF-8 bytes with no length prefix, followed by a zero byte when
    /// stringWithZero is set (the form BinaryReaderString reads back).
    /// </summary>
    public class BinaryWriterString : BinaryWriter
    {
        private readonly bool _stringWithZero;

        public BinaryWriterString(Stream output, bool stringWithZero = false) : base(output, Encoding.UTF8)
        {
            _stringWithZero = stringWithZero;
        }

        public override void Write(string value)
        {
            Write(Encoding.UTF8.GetBytes(value));
            if (_stringWithZero)
            {
                Write((byte)0);
            }
        }
    }
}
