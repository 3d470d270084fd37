/*
 * A word parameter for the SmartconnectCpModel slot. It declares one mask for the high byte and
 * one for the low byte of the stored word.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterSmartConnectCentralPanelModel : WordParam
    {
        private readonly ushort EF_CP_MODEL_MSK_PROD = 0xFF00;
        private readonly ushort EF_CP_MODEL_MSK_MODEL = 0x00FF;

        public TransmitterSmartConnectCentralPanelModel()
            : base((int) TransmitterParams.SmartconnectCpModel)
        {
        }
    }
}
