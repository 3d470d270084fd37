/*
 * Word parameter at number 2 whose 16-bit Value packs three boolean options into its low bits.
 * Each option is exposed as a property that reads or changes one bit and leaves the others
 * untouched.
 */
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxContactIdOptions : WordParam 
    {
        #region

        /// <summary>
        /// These masks are bits 0, 1 and 2 (values 1, 2 and 4). For example, Value 5 reads
        /// IsSystemAccount and IsSendSystemEventsToAllAccounts as true and IsPartitionAccounts as
        /// false.
        /// </summary>
        private readonly ushort isMainAcnMask = 1 << 0;
        private readonly ushort isOtherAcnsMask = 1 << 1;
        private readonly ushort isSendSystemEventsToAllAccountsMask = 1 << 2;

        public bool IsSystemAccount
        {
            get { return (Value & isMainAcnMask) != 0; }
            // Setting to true ORs the mask in; clearing uses Value & ~mask, computed as an int and
            // cast back to ushort. With Value 7, setting this option false gives 6.
            set { Value = value ? (ushort)(Value | isMainAcnMask) : (ushort)(Value & ~isMainAcnMask); }
        }

        public bool IsPartitionAccounts
        {
            get { return (Value & isOtherAcnsMask) != 0; }
            set { Value = value ? (ushort)(Value | isOtherAcnsMask) : (ushort)(Value & ~isOtherAcnsMask); }
        }

        public bool IsSendSystemEventsToAllAccounts
        {
            get { return (Value & isSendSystemEventsToAllAccountsMask) != 0; }
            set { Value = value
                    ? (ushort) (Value | isSendSystemEventsToAllAccountsMask)
                    : (ushort) (Value  & ~isSendSystemEventsToAllAccountsMask); }
        }

        #endregion
        #region Constructors

        public CpxContactIdOptions() : base(2)
        {
            
        }

        #endregion
    }
}
