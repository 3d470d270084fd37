/*
 * Adds exit and entry times to a transmitter's partition.
 */
namespace GaltaLio.Domain.Partitions
{
    public interface ITransmitterPartition:IPartition
    {
        short TimeForExit { get; set; }
        short TimeForEntry { get; set; }
    }
}
