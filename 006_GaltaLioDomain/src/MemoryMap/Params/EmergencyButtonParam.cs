/*
 * Packs an enable flag and button selections into one byte: bit 0 is the enable flag and button i
 * sits at bit i + 1, read and changed through the inherited Value.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Params
{
    public abstract class EmergencyButtonParam : ByteParam
    {
        private const byte EnabledMask = 0b_0000_0001;
        private const byte FirstButtonMask = 0b_0000_0010;

        public bool IsEnabled
        {
            get => (Value & EnabledMask) != 0;
            set => Value = (byte)(value ? Value | EnabledMask : Value & (~EnabledMask));
        }

        /// <summary>
        /// Example: index 2 gives mask 0b1000. An index of 7 or more shifts past the byte, so
        /// SetButton leaves Value unchanged and GetButton returns false.
        /// </summary>
        public void SetButton(int index, bool isSelected)
        {
            int mask = FirstButtonMask << index;
            Value = (byte)(isSelected ? Value | mask : Value & ~mask);
        }

        public bool GetButton(int index)
        {
            int mask = FirstButtonMask << index;
            return (Value & mask) > 0;
        }

        public EmergencyButtonParam(int index) : base(index)
        {
            Group = ParamGroup.DevicesWithZone;
            // The base constructor has already set Value to 0, so a new instance starts at 1.
            IsEnabled = true;
        }
    }
}
