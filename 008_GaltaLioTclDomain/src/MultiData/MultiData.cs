/*
 * One sector image made of a header, a rules-options block, the TCL text and the application data,
 * read and written back to back in that order. The lengths of the two text parts come from the
 * header's descriptors.
 */
using System.Linq;
using GaltaLio.Domain;
using GaltaLio.Utils;
using System.IO;

namespace GaltaLio.Tcl.Domain.MultiData
{
    public class MultiData : ISerializable
    {
        /// <summary>
        /// Byte offsets within the header: Stage, SectorIndex, PartDescSize and Reserved take one
        /// byte each and PartsCount takes two, so DataLength sits at 6 and DataCrc at 8.
        /// </summary>
        public static int DataLengthIndex { get => 6; }
        public static int CrcIndex = DataLengthIndex + sizeof(ushort);

        public MultiDataHeader Header { set; get; }
        public MultiDataRulesOptions Options { set; get; }
        public string Tcl { set; get; }
        public string ApplicationData { set; get; }

        public void Deserialize(BinaryReader reader)
        {
            Header = new MultiDataHeader();
            Header.Deserialize(reader);
            // The header leaves PartsDesc null for a cleared sector, so nothing more is read.
            if (Header.PartsDesc == null)
                return;

            Options = new MultiDataRulesOptions();
            Options.Deserialize(reader);

            Tcl = reader.ReadBytes(Header.PartsDesc.ElementAt(1).Length).ToUTF8String();
            ApplicationData = reader.ReadBytes(Header.PartsDesc.ElementAt(2).Length).ToUTF8String();
        }

        public void Serialize(BinaryWriter writer)
        {
            Header.Serialize(writer);
            Options.Serialize(writer);
            // Raw bytes are written with no length prefix, so readers rely on the descriptor
            // lengths.
            writer.Write(Tcl.ToBytes());
            writer.Write(ApplicationData.ToBytes());
        }
    }
}
