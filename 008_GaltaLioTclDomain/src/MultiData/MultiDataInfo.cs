/*
 * Describes sector limits and which script slots hold valid scripts. IsScriptValid tests the bit
 * at the given index, so a bitvector of 5 marks slots 0 and 2.
 */
using System;

namespace GaltaLio.Tcl.Domain.MultiData
{
    public class MultiDataInfo
    {
        public UInt16 SectorSize { get; set; }
        public UInt16 MaxScriptSize { get; set; }
        public byte MaxScriptsCount { get; set; }
        public UInt32 ValidScriptsBitvector { get; set; }

        public bool IsScriptValid(byte index)
        {
            return (ValidScriptsBitvector & (1 << index)) != 0;
        }
    }
}
