/*
 * Adds the wire format shared by the memory-map packets. Serialize appends a four-byte address, a
 * one-byte offset and a two-byte length after the packet name. Deserialize turns the single status
 * character that follows the name into a ChangeMemoryMapResult.
 */
using System;
using System.IO;
using System.Linq;

namespace GaltaLio.Domain.Snap.Packets
{
   public abstract class SnapPacketBaseWrite : SnapPacketBase
   {
      public uint Address { get; set; }

      public byte Offset { get; set; }

      public short Length { get; set; }

      public ChangeMemoryMapResult Result { get; private set; } 

      public override void Deserialize(BinaryReader reader)
      {
         base.Deserialize(reader);

         // Any status character other than the seven listed throws NotSupportedException, so
         // Result is set only for a recognized reply.
         switch (reader.ReadChar())
         {
            case '1':
               Result = ChangeMemoryMapResult.Correct;
               break;
            case '0':
               Result = ChangeMemoryMapResult.Error;
               break;
            case 'a':
               Result = ChangeMemoryMapResult.AuthorizationError;
               break;
            case 'm':
               Result = ChangeMemoryMapResult.MemoryRangeError;
               break;
            case 'f':
               Result = ChangeMemoryMapResult.FlashWriteError;
               break;
            case 's':
               Result = ChangeMemoryMapResult.MemorySizeError;
               break;
            case 'b':
               Result = ChangeMemoryMapResult.BufferSizeError;
               break;
            default:
               throw new NotSupportedException();
         }
      }

      public override void Serialize(BinaryWriter writer)
      {
         base.Serialize(writer);

         // Reversing the BitConverter bytes sends the value most significant byte first on a
         // little-endian host, e.g. 0x00012345 goes out as 00 01 23 45; Length is reversed the
         // same way in two bytes.
         writer.Write(BitConverter.GetBytes(Address).Reverse().ToArray());
         writer.Write(Offset);
         writer.Write(BitConverter.GetBytes(Length).Reverse().ToArray());
      }
   }
}
