/*
 * Packet 'P' that sends a code string followed by a zero byte and reads back one
 * authorization-type byte.
 */
using System;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
    public class SnapPacket_P : SnapPacketBase
    {

        public string Code { get; set; }
        public Connection.AuthorizationType AuthorizationType { get; private set; }
        public override string Name => "P";

        public override void Deserialize(BinaryReader reader)
        {
            base.Deserialize(reader);
            var authType = reader.ReadByte();
            // A byte that is not a defined AuthorizationType value falls back to R_ instead of
            // failing.
            this.AuthorizationType = Enum.IsDefined(typeof(Connection.AuthorizationType), (int)authType)
                ? (Connection.AuthorizationType)authType
                : Connection.AuthorizationType.R_;
        }
        public override void Serialize(BinaryWriter writer)
        {
            base.Serialize(writer);
            writer.Write(this.Code);
            writer.Write((byte)0);
        }

    }
}
