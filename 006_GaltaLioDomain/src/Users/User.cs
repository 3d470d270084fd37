/*
 * Models a user with per-partition arm and disarm rights, together with its binary record. The
 * record holds two access bitmasks, a category, an eight-byte code and, when the device supports
 * it, a 32-byte name. Deserialize and Serialize use the same field order; both pad code and name
 * with zero bytes to fixed sizes and cut them at the first zero byte on read. Partitions converts
 * the bitmasks to and from a map of partition number to PartitionsAccess flags. Id 0 is special:
 * it reads as Administrator and passes every partition access check.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Users
{
   public class User : ISerializable, IUser, ICloneable, IEquatable<User>
   {
      /// <summary>
      /// Bit n of each mask grants arm or disarm rights on partition n, so only partitions 0 to 7
      /// fit.
      /// </summary>
      protected byte _partitionArmAccess = 0;
      protected byte _partitionDisarmAccess = 0;
      protected string _name;
      protected UserCategoryType _category;

      /// <summary>
      /// Without a device, both name flags default to true, so the record includes the 32-byte
      /// name.
      /// </summary>
      public User()
      {
         SupportsName = true;
         SupportsUserNameInMemoryMap = true;

         // Name starts empty rather than null, which Serialize relies on when it measures and
         // writes _name.
         Name = string.Empty;
      }

      public User(IDevice device)
      {
         SupportsName = device.Properties.Support.UserName;
         SupportsUserNameInMemoryMap = device.Properties.Support.UserNameInMemoryMap;

         Name = string.Empty;
      }

      public virtual void Deserialize(System.IO.BinaryReader reader)
      {
         _partitionArmAccess = reader.ReadByte();
         _partitionDisarmAccess = reader.ReadByte();
         Category = (UserCategoryType)reader.ReadUInt16();

         // The code field is always CodeSize bytes; the text ends at the first zero byte, or uses
         // all eight bytes if there is none.
         var codeBuffer = reader.ReadBytes(CodeSize);
         int end = Array.IndexOf(codeBuffer, (byte)0);
         Code = Encoding.UTF8.GetString(codeBuffer, 0, end < 0 ? codeBuffer.Length : end);

         if (SupportsUserNameInMemoryMap)
         {
            byte[] nameBuffer = reader.ReadBytes(NameSize);
            end = Array.IndexOf(nameBuffer, (byte)0);
            Name = Encoding.UTF8.GetString(nameBuffer, 0, end < 0 ? nameBuffer.Length : end);
         }
      }

      public virtual void Serialize(System.IO.BinaryWriter writer)
      {
         writer.Write(_partitionArmAccess);
         writer.Write(_partitionDisarmAccess);
         writer.Write((UInt16)Category);
         writer.Write(Code);
         writer.Write(new byte[CodeSize - Code.Length]);

         if (SupportsUserNameInMemoryMap)
         {
            writer.Write(_name);

            // Add trailing padding
            var paddingLength = NameSize - Encoding.UTF8.GetByteCount(_name);
            // For example, a name of 5 UTF-8 bytes gets 27 zero bytes, filling the 32-byte field.
            writer.Write(new byte[paddingLength]);
         }
      }

      public bool SupportsName { get; set; }

      public bool SupportsUserNameInMemoryMap { get; set; }

      public static readonly int CodeSize = 8;

      public static readonly int NameSize = 32;

      public byte Id { get; set; }

      public bool GetPartitionArmAccess(int number)
      {
         // Id 0 passes for every partition regardless of the mask; otherwise bit number is tested,
         // e.g. mask 0b101 grants partitions 0 and 2.
         return Id == 0 || (_partitionArmAccess & (1 << number)) > 0;
      }

      public bool GetPartitionDisarmAccess(int number)
      {
         return Id == 0 || (_partitionDisarmAccess & 1 << number) > 0;
      }

      public void SetPartitionArmAccess(int number, bool value)
      {
         // Passing true sets the bit; passing false clears it.
         if (value)
            _partitionArmAccess |= (byte)(1 << number);
         else
            _partitionArmAccess &= (byte)~(1 << number);
      }

      public void SetPartitionDisarmAccess(int number, bool value)
      {
         if (value)
            _partitionDisarmAccess |= (byte)(1 << number);
         else
            _partitionDisarmAccess &= (byte)~(1 << number);
      }

      public IDictionary<int, byte> Partitions
      {
         get
         {
            return GetPartitions();
         }

         set
         {
            SetPartitions(value);
         }
      }

      public UserCategoryType Category
      {
         // Reads as Administrator whenever Id is 0, whatever was stored, so Id must be set before
         // Category is relied on.
         get => Id == 0 ? UserCategoryType.Administrator : _category; 
         set => _category = value;
      }

      public string Code { get; set; }

      public string Name
      {
         get => _name;
         set => SetName(value);
      }

      public string PhoneNumber { get; set; }

      public ICollection<ISmartTag> SmartTags { get; set; }

      public ICollection<IRemoteController> RemoteControllers { get; set; }

      /// <summary>
      /// Only an empty Code marks the user inactive.
      /// </summary>
      public bool IsActive => Code != string.Empty;

      /// <summary>
      /// Rebuilds both masks from scratch. Disarm rights are dropped when Category reads NoDisarm
      /// at that moment, so Category must be set before Partitions.
      /// </summary>
      private void SetPartitions(IDictionary<int, byte> value)
      {
         _partitionArmAccess = 0;
         _partitionDisarmAccess = 0;

         foreach (var item in value)
         {
            int number = item.Key;

            if ((item.Value & PartitionsAccess.Arm) > 0)
            {
               _partitionArmAccess |= (byte)(1 << number);
            }

            if (((item.Value & PartitionsAccess.Disarm) > 0) && (Category != UserCategoryType.NoDisarm))
            {
               _partitionDisarmAccess |= (byte)(1 << number);
            }
         }
      }

      /// <summary>
      /// Walks 32 bit positions, but the masks are bytes, so only keys 0 to 7 can appear, and
      /// partitions with no rights are left out. Example: arm 0b101 and disarm 0b001 give {0:
      /// Arm|Disarm, 2: Arm}.
      /// </summary>
      public IDictionary<int, byte> GetPartitions()
      {
         var result = new Dictionary<int, byte>();
         int flag = 1;

         for (int i = 0; i < 32; i++)
         {
            byte accessMask = 0;
            if ((_partitionArmAccess & flag) > 0)
            {
               accessMask |= PartitionsAccess.Arm;
            }

            if ((_partitionDisarmAccess & flag) > 0)
            {
               accessMask |= PartitionsAccess.Disarm;
            }

            if (accessMask > 0)
            {
               result[i] = accessMask;
            }

            flag <<= 1;
         }


         return result;
      }

      /// <summary>
      /// Keeps the name within NameSize UTF-8 bytes after trimming; a null value throws in Trim.
      /// </summary>
      private void SetName(string value)
      {
         // Delete whitespaces before and after the name
         value = value.Trim();

         if (Encoding.UTF8.GetBytes(value).Length > NameSize)
         {
            // First cut and sequentially remove one character from the end until the name is shorter than the maximum
            value = value.Substring(0, Math.Min(NameSize, value.Length));
            // Example: 20 two-byte characters are 40 bytes. The first cut keeps all 20 characters,
            // and the loop then drops characters until 16 remain at 32 bytes.
            while (Encoding.UTF8.GetBytes(value).Length > NameSize)
            {
               value = value.Substring(0, value.Length - 1).TrimEnd();
            }
         }

         _name = value;
      }

      public override string ToString()
      {
         return Name;
      }

      public override int GetHashCode()
      {
         return base.GetHashCode();
      }

      public override bool Equals(object obj)
      {
         return Equals(obj as User);
      }

      public bool Equals(User other)
      {
         return other != null &&
                Id == other.Id &&
                Partitions.DifferenceWith(other.Partitions).Count() == 0 &&
                Category == other.Category &&
                Code == other.Code &&
                Name == other.Name &&
                PhoneNumber == other.PhoneNumber &&
                IsActive == other.IsActive;
      }

      public object Clone()
      {
         var @this = (IUser)this;
         // The initializer sets Id before Category and Category before Partitions, so the Id 0 and
         // NoDisarm rules in those setters see the copied values.
         return new User
         {
            Id = @this.Id,
            Name = @this.Name.StringClone(),
            Category = @this.Category,
            Code = @this.Code.StringClone(),

            // Otherwise pointer by correlation Partitions on dictionary
            Partitions = new Dictionary<int, byte>(@this.Partitions),
            SupportsName = SupportsName,
            SupportsUserNameInMemoryMap = SupportsUserNameInMemoryMap
         };
      }
   }
}
