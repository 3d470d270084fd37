/*
 * Gives the first partition index and the first empty partition.
 */
using GaltaLio.Domain.Partitions;

namespace GaltaLio.Services
{
    public interface IPartitionService
    {
        short GetFirstIndex();

        IPartition GetFirstEmptyPartition();
    }
}
