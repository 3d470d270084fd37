/*
 * Keeps the EventAdvancedOutputs pool entry as a plain byte array, and Deserialize copies Length
 * bytes from the reader into Datas.
 */
using System.IO;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterEventAdvanedOutputs : DtaParamInPoolData
    {
        public byte[] Datas { get; set; }

        public TransmitterEventAdvanedOutputs(int length)
            : base((int) TransmitterDtaParams.EventAdvancedOutputs, length)
        {
        }

        public override void Deserialize(BinaryReader reader)
        {
            // ReadBytes returns fewer bytes than Length when the stream ends early, so Datas can
            // be shorter than Length.
            Datas = reader.ReadBytes(Length);
        }

        public override void Serialize(BinaryWriter writer)
        {
        }
    }
}
