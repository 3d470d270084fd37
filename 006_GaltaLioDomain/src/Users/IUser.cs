/*
 * A user contract: id, name, read-only active flag, category, code, a partition map and cloning.
 * Per-partition arm and disarm access are read and written through separate get and set methods
 * taking a partition number.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace GaltaLio.Domain.Users
{
    public interface IUser:ICloneable
    {
        byte Id { get; set; }

        string Name { get; set; }

        bool IsActive { get; }

        UserCategoryType Category { get; set; }

        string Code { get; set; }

        bool GetPartitionArmAccess(int number);

        bool GetPartitionDisarmAccess(int number);

        void SetPartitionArmAccess(int number, bool value);

        void SetPartitionDisarmAccess(int number, bool value);

        /// <summary>
        /// Maps an int key to a byte value; the access methods above are separate members of the
        /// contract.
        /// </summary>
        IDictionary<int, byte> Partitions { get; set; }
    }
}
