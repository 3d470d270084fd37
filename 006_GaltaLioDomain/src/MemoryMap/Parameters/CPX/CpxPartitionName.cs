/*
 * Declares Str16Param subclasses of two kinds. CpxPartitionName and CpxUserPhoneNumber pass -1 to
 * the base and then set Index from MemoryBlock.GetIndexInMemoryBlock, using their MemoryBlocks and
 * the caller's number. The others use fixed numbers 43 to 49 and set an initial Value in the
 * constructor.
 */
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap.Parameters.CPX
{
    public class CpxPartitionName : Str16Param, IBlockedIndexesParam
    {
        #region Properties

        /// <summary>
        /// Two blocks, 20–21 and 37–42. Because MemoryBlocks is an expression-bodied property, it
        /// builds a new array on each read.
        /// </summary>
        public MemoryBlock[] MemoryBlocks => new[] {new MemoryBlock {StartIndex = 20, EndIndex = 21}, new MemoryBlock {StartIndex = 37, EndIndex = 42}};

        #endregion

        #region Constructors

        public CpxPartitionName(int number) : base(-1)
        {
            // Unlike the fixed-number types in this file, this constructor leaves Value as the
            // base sets it.
            this.Index = MemoryBlock.GetIndexInMemoryBlock(this, this.MemoryBlocks, number);
        }

        #endregion
    }

    public class CpxBackupServerPhoneNumber : Str16Param 
    {
        #region Constructors

        public CpxBackupServerPhoneNumber() : base(43)
        {
            this.Value = string.Empty;
        }

        #endregion
    }

    public class CpxSim2CardPin : Str16Param
    {
        #region Constructors

        public CpxSim2CardPin() : base(44)
        {
            // This is the only non-empty default in this file; the other fixed-number types start
            // with string.Empty.
            this.Value = "1111";
        }

        #endregion
    }

    /// <summary>
    /// The five WiFi network parameter types here take the consecutive numbers 45 to 49 and differ
    /// only in that number.
    /// </summary>
    public class CpxWiFiNetworkParametersDns1 : Str16Param
    {
        #region Constructors

        public CpxWiFiNetworkParametersDns1() : base(45)
        {
            this.Value = string.Empty;
        }

        #endregion
    }

    public class CpxWiFiNetworkParametersDns2 : Str16Param
    {
        #region Constructors

        public CpxWiFiNetworkParametersDns2() : base(46)
        {
            this.Value = string.Empty;
        }

        #endregion
    }

    public class CpxWiFiNetworkParametersAddress : Str16Param
    {
        #region Constructors

        public CpxWiFiNetworkParametersAddress() : base(47)
        {
            this.Value = string.Empty;
        }

        #endregion
    }

    public class CpxWiFiNetworkParametersMask : Str16Param
    {
        #region Constructors

        public CpxWiFiNetworkParametersMask() : base(48)
        {
            this.Value = string.Empty;
        }

        #endregion
    }

    public class CpxWiFiNetworkParametersGate : Str16Param
    {
        #region Constructors

        public CpxWiFiNetworkParametersGate() : base(49)
        {
            this.Value = string.Empty;
        }

        #endregion
    }

    public class CpxUserPhoneNumber : Str16Param, IBlockedIndexesParam
    {
        #region Properties

        /// <summary>
        /// One block, 22–31, which falls between the two CpxPartitionName blocks.
        /// </summary>
        public MemoryBlock[] MemoryBlocks => new[] {new MemoryBlock {StartIndex = 22, EndIndex = 31}};

        #endregion

        #region Constructors

        public CpxUserPhoneNumber(int number) : base(-1)
        {
            this.Index = MemoryBlock.GetIndexInMemoryBlock(this, this.MemoryBlocks, number);
        }

        #endregion
    }
}
