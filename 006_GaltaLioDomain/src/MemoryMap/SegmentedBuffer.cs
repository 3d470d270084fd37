/*
 * Models one page of memory at address Start, first filled with 0xFF, together with a list of free
 * ranges kept as half-open [Start, End) segments. FillBytes copies the part of a data block that
 * overlaps the page into Bytes and trims, splits or drops the free ranges the block covers. IsFull
 * and IsEmpty read that free list.
 */
using System.Collections.Generic;

namespace GaltaLio.Domain.MemoryMap
{
    public class Segment
    {
        public uint Start { get; set; }
        public uint End { get; set; }

        public Segment(uint start, uint end)
        {
            Start = start;
            End = end;
        }

        public uint Length
        {
            get
            {
                // End is exclusive, and a segment whose Start is past its End counts as length 0.
                if (Start > End)
                    return 0;
                return End - Start;
            }
        }
    }

    public class SegmentedBuffer
    {
        public uint Start { get; set; }
        public byte[] Bytes { get; set; }

        public List<Segment> FreeRanges { get; set; }

        public SegmentedBuffer(uint start, uint pageSize)
        {
            Start = start;
            Bytes = new byte[pageSize];
            for (int x = 0; x < pageSize; ++x)
            {
                Bytes[x] = 0xFF;
            }

            FreeRanges = new List<Segment> { new Segment(start, start + pageSize) };
        }

        public uint Length => (uint)Bytes.Length;
        public uint End => Start + Length;
        public bool IsFull => FreeRanges.Count == 0;
        /// <summary>
        /// True only while one free range still spans the whole page.
        /// </summary>
        public bool IsEmpty => FreeRanges.Count == 1 && FreeRanges[0].Start == Start && FreeRanges[0].End == (Start + Bytes.Length);

        public void FillBytes(uint start, byte[] data)
        {
            Segment newSegment = null;
            var length = (uint)data.Length;
            var end = start + length;


            if (start < Start + Length && end > Start)
            {
                bool s_out = start > Start;
                bool e_out = end > Start + Length;
                // When data starts before the page, inSrc skips its leading bytes; otherwise inDst
                // is the offset into the page. Example: for page 100..116, 8 bytes at 96 copy
                // data[4..7] into Bytes[0..3].
                uint inSrc = s_out ? 0u : Start - start;
                uint inDst = (uint)(s_out ? start - Start : 0);

                // how many bytes to copy
                uint inCnt = length - inSrc;
                if (inCnt > (Length - inDst))
                    inCnt = Length - inDst;

                for (uint x = 0; x < inCnt; ++x)
                    Bytes[inDst++] = data[inSrc++];
            }

            foreach (var seg in FreeRanges)
            {
                if (start < seg.End && end > seg.Start)
                {
                    bool s_out = (start > seg.Start);
                    bool e_out = (end < seg.End);
                    // Bit 0 means the block starts inside the segment and bit 1 means it ends
                    // inside. Mode 0 covers the segment fully, 1 cuts its tail, 2 cuts its head,
                    // and 3 splits it in two.
                    int switchMode = (s_out ? 1 : 0) + (e_out ? 2 : 0);
                    switch (switchMode)
                    {
                        case 0:
                            // Marked here and removed after the loop, because the list cannot
                            // change while it is being enumerated.
                            seg.Start = seg.End = 0;
                            break;
                        case 1:
                            seg.End = start;
                            break;
                        case 2:
                            seg.Start = end;
                            break;
                        case 3:
                        default:
                            // Example: free range 104..116 and a block at 106..110 leave 104..106
                            // and a new 110..116.
                            newSegment = new Segment(end, seg.End);
                            seg.End = start;
                            break;
                    }
                }
            }

            FreeRanges.RemoveAll(x => x.Start == 0 && x.End == 0);
            if (newSegment != null)
                FreeRanges.Add(newSegment);
        }
    }
}
