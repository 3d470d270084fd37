/*
 * Handles the C packet. Serialize sends the name, the DeviceInfo value as two uppercase hex digits
 * (e.g. 26 as "1A") and a zero byte. Deserialize parses the same two hex digits back into
 * DeviceInfo, skips one byte and reads the next eight bytes as the UTF-8 Code. The programming
 * variant only turns IgnoreAllErrors on by default.
 */
using System;
using System.Globalization;
using System.IO;
using GaltaLio.Domain.Device;

namespace GaltaLio.Domain.Snap.Packets
{
   public class SnapPacket_C : SnapPacketBase
   {
      private readonly Int32 _codeLength = 8;

      public DeviceInfo DeviceInfo { get; set; }

      public string Code { get; private set; }

      public override string Name => "C";

      public override void Deserialize(BinaryReader reader)
      {
         base.Deserialize(reader);

         var sHexVal = new string(reader.ReadChars(2));
         DeviceInfo = (DeviceInfo)Int32.Parse(sHexVal, NumberStyles.HexNumber);

         // The separator byte is consumed without being checked.
         reader.ReadBytes(":".Length);

         Code = System.Text.Encoding.UTF8.GetString(reader.ReadBytes(_codeLength));
      }

      public override void Serialize(BinaryWriter writer)
      {
         base.Serialize(writer);
         writer.Write(((int)DeviceInfo).ToString("X2"));
         writer.Write((byte)0);
      }
   }

   public class SnapPacket_C_Programming : SnapPacket_C
   {
      public override bool IgnoreAllErrors { get; set; } = true;
   }
}
