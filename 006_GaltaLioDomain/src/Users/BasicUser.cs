/*
 * Reads and writes a user record that carries an explicit id and no name, optionally preceded by a
 * four-byte CRC. An id of -1 marks an inactive slot. For that slot the access bytes, category and
 * code are still read to keep the reader positioned on the next field, but the category becomes
 * Regular and the code becomes empty.
 */
using System;
using System.IO;
using System.Text;

namespace GaltaLio.Domain.Users
{
   public class BasicUser : User
   {
      private readonly bool _withCRC;

      public uint CRC { get; private set; }

      public BasicUser(bool withCRC)
      {
         _withCRC = withCRC;

         CRC = 0;
      }

      public override void Deserialize(BinaryReader reader)
      {
         bool userNotActive = false;
         if (_withCRC)
         {
            CRC = reader.ReadUInt32();
         }
         Int32 id = reader.ReadInt32();
         if (id >= 0 && id <= 255)
         {
            Id = (byte)id;
         }
         else if (id == -1)
         {
            userNotActive = true;
         }
         else
         {
            throw new Exception(string.Format("User Id {0} out of range", id));
         }

         _partitionArmAccess = reader.ReadByte();
         _partitionDisarmAccess = reader.ReadByte();

         if (!userNotActive)
         {
            // Values above 3 would set bits beyond partitions 0 and 1, so an active user may hold
            // access only to those two.
            if (_partitionArmAccess > 3 ||
                _partitionDisarmAccess > 3)
            {
               throw new Exception(string.Format("User Id {0} bad partition access bits", id));
            }
         }

         var category = (UserCategoryType)reader.ReadUInt16();
         if (!userNotActive)
         {
            Category = category;
         }
         else
         {
            Category = UserCategoryType.Regular;
         }

         var codeBuffer = reader.ReadBytes(CodeSize);
         if (!userNotActive)
         {
            int end = Array.IndexOf(codeBuffer, (byte)0);
            Code = Encoding.UTF8.GetString(codeBuffer, 0, end >= 0 ? end : codeBuffer.Length);
         }
         else
         {
            Code = "";
         }
         Name = "";
      }

      public override void Serialize(BinaryWriter writer)
      {
         // Id 255 is written back as -1, the inactive marker; the value is an int, so it takes
         // four bytes, and no CRC is written.
         writer.Write(Id != 255 ? Id : -1);
         writer.Write(_partitionArmAccess);
         writer.Write(_partitionDisarmAccess);
         writer.Write((UInt16)Category);
         writer.Write(Code);
         writer.Write(new byte[CodeSize - Code.Length]);
      }
   }
}
