/*
 * Base partition contract: settable id and name, read-only number and display names, a default
 * flag, and cloning.
 */
using System;


namespace GaltaLio.Domain.Partitions
{
    public interface IPartition : ICloneable
    {
        short Id { get; set; }

        short Number { get; }

        string Name { get; set; }
        
        string DisplayName { get; }

        string DisplayNameFull { get; }

        bool IsDefault { get; set; }
    }
}
