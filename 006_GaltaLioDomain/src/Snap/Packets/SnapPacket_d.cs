/*
 * Sets or reads the device clock. Serialize sends DateTime with a two-digit year. Deserialize
 * reads back the same number of characters and parses them with a four-digit year format.
 */
using System;
using System.Globalization;
using System.IO;

namespace GaltaLio.Domain.Snap.Packets
{
   public class SnapPacket_d : SnapPacketBase
   {
      public readonly string DateFormatWrite = "yy-MM-dd,HH:mm:ss";
      public readonly string DateFormatRead = "yyyy-MM-dd,HH:mm:ss";

      public override string Name => "d";

      public DateTime DateTime { get; private set; }

      /// <summary>
      /// The parameterless constructor captures the local time at the moment of construction.
      /// </summary>
      public SnapPacket_d() : this(DateTime.Now)
      {
      }

      public SnapPacket_d(DateTime dateTime)
      {
         DateTime = dateTime;
      }

      public override void Deserialize(BinaryReader reader)
      {
         base.Deserialize(reader);

         // Deserialize current date and time
         string sDatetimeControler = new string(reader.ReadChars(DateFormatWrite.Length));

         // Prefixing "20" turns the two-digit year into the four digits DateFormatRead expects, so
         // a year yy read from the device always becomes 20yy.
         DateTime = DateTime.ParseExact("20" + sDatetimeControler, DateFormatRead, CultureInfo.InvariantCulture);
      }

      public override void Serialize(BinaryWriter writer)
      {
         base.Serialize(writer);
         writer.Write(DateTime.ToString(DateFormatWrite));
      }
   }
}
