/*
 * Maps a zero-based item number onto a memory index spread over one or more inclusive index
 * ranges, and returns -1 when the number lies past every range. The overload that takes a Param
 * also logs that miss through NLog, naming the Param's short class name and Type.
 */
using System;
using NLog;

namespace GaltaLio.Domain.MemoryMap.Params
{
    public class MemoryBlock
    {
        public int StartIndex { get; set; }
        public int EndIndex { get; set; }

        /// <summary>
        /// Both ends are inclusive, so 19..21 has size 3.
        /// </summary>
        public int Size => (EndIndex - StartIndex) + 1;

        /// <summary>
        /// Walks the blocks in order and subtracts each block's size until nr fits. Example: with
        /// blocks 0..3 and 10..11, nr 5 is not below 4, so nr becomes 1 and the result is 10 + 1 =
        /// 11; nr 6 returns -1.
        /// </summary>
        public static int GetIndexInMemoryBlock(MemoryBlock[] memoryBlock, int nr)
        {
            int index = -1;
            foreach (var block in memoryBlock)
            {
                if (nr < block.Size)
                {
                    index = block.StartIndex + nr;
                    break;
                }

                nr -= block.Size;
            }

            return index;
        }

        public static int GetIndexInMemoryBlock(Param param, MemoryBlock[] memoryBlock, int nr)
        {
            int index = GetIndexInMemoryBlock(memoryBlock, nr);
            if (index == -1)
            {
                Logger logger = LogManager.GetCurrentClassLogger();
                string className = param.GetType().ToString();
                if (className.LastIndexOf('.') > 0)
                    className = className.Substring(className.LastIndexOf('.') + 1);
                string message = $"Index {nr.ToString()} out of range for {className} ({param.Type.ToString()})";
                logger.Error(message);
            }

            return index;
        }
    }
}
