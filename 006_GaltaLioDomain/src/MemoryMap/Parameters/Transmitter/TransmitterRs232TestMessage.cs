using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using System.IO;
using System.Text;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    /// <summary>
    /// Pooled text for the RS-232 test message, read as UTF-8 from Length bytes.
    /// </summary>
    public class TransmitterRs232TestMessage : DtaParamInPoolData
    {
        public string Message { get; set; }

        public TransmitterRs232TestMessage(int length)
            : base((int)TransmitterDtaParams.Rs232TestMessage, length)
        {
            Message = string.Empty;
        }

        public override void Deserialize(BinaryReader reader)
        {
            var bytes = reader.ReadBytes(Length);
            Message = System.Text.Encoding.UTF8.GetString(bytes);
        }

        public override void Serialize(BinaryWriter writer)
        {
            // Callers hand in a BinaryWriterString, which writes the UTF-8 bytes with no length
            // prefix: the layout Deserialize reads.
            writer.Write(Message);
        }
    }
}
