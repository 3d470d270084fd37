/*
 * Converts a pooled data block at index 32 into per-event lists of output actions and back. The
 * block starts with two header bytes, the output count and the bits per output, followed by
 * fixed-size event records. Deserialize derives the record width and a bit mask from the header,
 * then unpacks each record into one action per output, lowest bits first. Serialize writes the
 * header, then repacks each event's Outputs in reverse so the first output again lands in the low
 * bits. Record widths other than one or two bytes produce no events and write no records.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Outputs;
using GaltaLio.Utils;

namespace GaltaLio.Domain.MemoryMap.Parameters.Transmitter.DtaParams
{
    public class TransmitterOutputsAdvancedControl : DtaParamInPoolData
    {
        /// <summary>
        /// Both values come from the first two bytes, and their product fixes the record width.
        /// </summary>
        public byte NumberOfOutputs { get; set; }
        public byte BitsPerOutput { get; set; }

        public IList<OutputsAdvancedControl> Events { get; set; }

        /// <summary>
        /// Header size in bytes, which is subtracted from Length before records are counted.
        /// </summary>
        public readonly int SizeOfBasicInfo = 2;

        //---------------------------------------------------------------------

        public TransmitterOutputsAdvancedControl(int length)
            : base(32, length)
        {
            // Starting empty means a fresh instance serializes as the header alone.
            Events = new List<OutputsAdvancedControl>();
        }

        //---------------------------------------------------------------------

        public override void Deserialize(BinaryReader reader)
        {
            NumberOfOutputs = reader.ReadByte();
            BitsPerOutput = reader.ReadByte();

            // Example: 3 outputs at 3 bits need 9 bits, so each record takes 2 bytes.
            var bytesPerEvent = BytesPerEvent(NumberOfOutputs * BitsPerOutput);
            var mask = GetMask(BitsPerOutput);

            // Events is replaced rather than appended to, so repeated calls do not accumulate
            // results.
            Events = new List<OutputsAdvancedControl>();

            // Record count is the space left after the header, divided by the record width, with
            // any remainder ignored. Example: Length 10 with 2-byte records gives (10 - 2) / 2 = 4
            // events. A header whose product is 0 makes the width 0, and this division then throws
            // DivideByZeroException.
            for (var i = 0; i < (Length - SizeOfBasicInfo) / bytesPerEvent; i++)
            {
                if (bytesPerEvent == 1)
                {
                    var value = reader.ReadByte();
                    var outputsAdvancedControl = new OutputsAdvancedControl();
                    for (var o = 0; o < NumberOfOutputs; o++)
                    {
                        // Each pass keeps the lowest BitsPerOutput bits as one action, then shifts
                        // them out, so output 0 comes from the least significant bits.
                        outputsAdvancedControl.Outputs.Add((AdvancedOutputControlAction)(value & mask));
                        value >>= BitsPerOutput;
                    }
                    Events.Add(outputsAdvancedControl);
                }
                else if (bytesPerEvent == 2)
                {
                    // The raw UInt16 goes through Converters.Reverse before unpacking. Serialize
                    // applies the same call before writing, so both directions agree on byte
                    // order.
                    var value = Converters.Reverse(reader.ReadUInt16());
                    var outputsAdvancedControl = new OutputsAdvancedControl();
                    for (var o = 0; o < NumberOfOutputs; o++)
                    {
                        outputsAdvancedControl.Outputs.Add((AdvancedOutputControlAction)(value & mask));
                        value >>= BitsPerOutput;
                    }
                    Events.Add(outputsAdvancedControl);
                }
            }
        }

        //---------------------------------------------------------------------
        
        public override void Serialize(BinaryWriter writer)
        {
            // One record is written per entry in Events, regardless of Length.
            writer.Write(NumberOfOutputs);
            writer.Write(BitsPerOutput);

            var bytesPerEvent = BytesPerEvent(NumberOfOutputs * BitsPerOutput);

            foreach (var e in Events)
            {
                if (bytesPerEvent == 1)
                {
                    byte value = 0;
                    // Walking Outputs backwards and shifting left before each OR puts the first
                    // output in the lowest bits, mirroring Deserialize. Example: outputs [1, 2] at
                    // 3 bits give 2, then (2 << 3) | 1 = 17, which unpacks as 17 & 7 = 1 and then
                    // 2.
                    foreach (var output in e.Outputs.Reverse())
                        value = (byte)((value << BitsPerOutput) | (byte)output);
                    writer.Write(value);
                }
                else if (bytesPerEvent == 2)
                {
                    ushort value = 0;
                    foreach (var output in e.Outputs.Reverse())
                        value = (ushort)((value << BitsPerOutput) | (byte)output);
                    writer.Write(Converters.Reverse(value));
                }
            }
        }

        //---------------------------------------------------------------------
        
        private int BytesPerEvent(int bitsNeeded)
        {
            // Rounds a bit count up to whole bytes. Example: 9 bits gives 9 / 8 = 1, plus 1 for
            // the remainder, so 2 bytes; 8 bits gives exactly 1.
            var value = bitsNeeded/8;
            var result = value + (bitsNeeded%8 == 0 ? 0 : 1);
            return result;
        }

        //---------------------------------------------------------------------
        
        private byte GetMask(byte bitsPerOutput)
        {
            // Builds a mask of the low bitsPerOutput bits by repeatedly OR-ing in a left shift.
            // Example: 3 gives 1, then 0b11, then 0b111 = 7. Inputs 0 and 1 both return 1.
            byte result = 1;
            for (var i = 1; i < bitsPerOutput; i++)
                result = (byte)(result | (result << 1));
            return result;
        }

        //---------------------------------------------------------------------

        public class OutputsAdvancedControl
        {
            public IList<AdvancedOutputControlAction> Outputs { get; set; }

            public OutputsAdvancedControl()
            {
                // Starts empty, and Deserialize fills it with one action per output.
                Outputs = new List<AdvancedOutputControlAction>();
            }
        }
    }
}
