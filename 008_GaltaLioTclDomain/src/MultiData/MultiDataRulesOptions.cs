/*
 * Rule metadata block stored as the first part of a sector. It holds four single-byte fields,
 * three 32-bit rights masks, a fixed 32-byte label and four event-table bytes, followed directly
 * by the event entries. Reading and writing follow the same field order, and Size must match the
 * bytes Serialize produces.
 */
using GaltaLio.Utils;
using System;
using System.Collections.Generic;
using System.IO;
using GaltaLio.Domain;

namespace GaltaLio.Tcl.Domain.MultiData
{
    public class MultiDataRulesOptions : ISerializable
    {
        public byte RuleNumber { get; set; }
        public byte NextOptionsPart { get; set; }
        public byte Activity { get; set; }
        public byte Ownership { get; set; }
        public UInt32 RightsToView { get; set; }
        public UInt32 RightsToModify { get; set; }
        public UInt32 RightsToExec { get; set; }
        public static int LabelSize { get => 32; }
        public string Label { get; set; }
        public byte EventTableElementSize { get; set; }
        public byte EventTableElementsCount { get; set; }
        public byte Reserved { get; set; }
        public byte EventTableOffset { get; set; }
        public ICollection<MultiDataEvent> Events { get; set; }

        /// <summary>
        /// The fixed part is 4 + 12 + 32 + 4 = 52 bytes, plus 12 per event, so three events give
        /// 88.
        /// </summary>
        public int Size => 52 + MultiDataEvent.Size * Events.Count;

        public void Deserialize(BinaryReader reader)
        {
            RuleNumber = reader.ReadByte();
            NextOptionsPart = reader.ReadByte();
            Activity = reader.ReadByte();
            Ownership = reader.ReadByte();
            RightsToView = reader.ReadUInt32();
            RightsToModify = reader.ReadUInt32();
            RightsToExec = reader.ReadUInt32();
            // Exactly 32 bytes are read, and trailing zero padding is trimmed so a short label
            // reads back as written.
            Label = reader.ReadBytes(LabelSize).ToUTF8String().TrimEnd('\0');
            EventTableElementSize = reader.ReadByte();
            EventTableElementsCount = reader.ReadByte();
            Reserved = reader.ReadByte();
            EventTableOffset = reader.ReadByte();

            // The entry count alone decides how many 12-byte entries are read from the current
            // position.
            Events = new List<MultiDataEvent>(EventTableElementsCount);
            for (int index = 0; index < EventTableElementsCount; index++)
            {
                var multiEvent = new MultiDataEvent();
                multiEvent.Deserialize(reader);
                Events.Add(multiEvent);
            }
        }

        public void Serialize(BinaryWriter writer)
        {
            writer.Write(RuleNumber);
            writer.Write(NextOptionsPart);
            writer.Write(Activity);
            writer.Write(Ownership);
            writer.Write(RightsToView);
            writer.Write(RightsToModify);
            writer.Write(RightsToExec);
            var labelBytes = Label.ToBytes();
            var labelLength = Math.Min(labelBytes.Length, LabelSize);
            writer.Write(labelBytes, 0, labelLength);
            // A label longer than 32 bytes is cut to 32 bytes; a shorter one is padded with zeroes.
            for (int index = 0; index < LabelSize - labelLength; index++)
            {
                writer.Write((byte)0); // fill the array with remaining zeroes
            }
            writer.Write(EventTableElementSize);
            writer.Write(EventTableElementsCount);
            writer.Write(Reserved);
            writer.Write(EventTableOffset);

            // Every entry in Events is written while the count byte is written as stored, so the
            // two must agree for Deserialize to read the table back.
            foreach (var evnt in Events)
            {
                evnt.Serialize(writer);
            }
        }
    }
}
