/*
 * A word parameter for the GenerateDialtone slot. Building any instance sets the shared static
 * DefaultValue to 440.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter
{
    public class TransmitterGenerateDialtone : WordParam
    {
        public static ushort DefaultValue { get; private set; }

        public TransmitterGenerateDialtone()
            : base((int) TransmitterParams.GenerateDialtone)
        {
            DefaultValue = 440;
        }
    }
}
