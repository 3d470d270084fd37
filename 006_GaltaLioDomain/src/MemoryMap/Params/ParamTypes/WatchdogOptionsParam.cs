/*
 * A 32-bit Param in which bits 31 and 30 are reset flags, bits 0 upward select outputs to
 * activate, and bits 8 upward select outputs to activate immediately. Its slot comes from
 * MemoryBlocks and the item number. Bit tests and updates go through the inherited GetMask and
 * SetMask.
 */
namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes
{
    public abstract class WatchdogOptionsParam : DwordParam, IBlockedIndexesParam
    {
        public readonly uint SubmoduleResetMask = 0x80000000;
        public readonly uint DeviceResetMask = 0x40000000;

        public abstract MemoryBlock[] MemoryBlocks { get; }

        public bool IsSubmoduleReset
        {
            get => GetMask(SubmoduleResetMask);
            set => SetMask(SubmoduleResetMask, value);
        }

        public bool IsDeviceReset
        {
            get => GetMask(DeviceResetMask);
            set => SetMask(DeviceResetMask, value);
        }

        public bool GetActivateOutput(int outputId)
        {
            // Example: outputId 2 gives 0x4 here and 0x400 in the immediate variant.
            var mask = (uint)(1 << outputId);
            return GetMask(mask);
        }

        public void SetActivateOutput(int outputId, bool set)
        {
            var mask = (uint)(1 << outputId);
            SetMask(mask, set);
        }

        public bool GetImmediatelyActivateOutput(int outputId)
        {
            var mask = (uint)(0x100 << outputId);
            return GetMask(mask);
        }

        public void SetImmediatelyActivateOutput(int outputId, bool set)
        {
            var mask = (uint)(0x100 << outputId);
            SetMask(mask, set);
        }

        public WatchdogOptionsParam(int number) : base(-1)
        {
            // MemoryBlocks is read here, before the constructor body of any subclass runs, so an
            // override must not depend on state set in that body. A number past the blocks leaves
            // Index at -1.
            Index = MemoryBlock.GetIndexInMemoryBlock(this, MemoryBlocks, number);
            Value = 0;
        }
    }
}
