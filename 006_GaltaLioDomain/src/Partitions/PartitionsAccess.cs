/*
 * Builds a per-partition access map in which each value is a bit mask of the `Arm` and `Disarm`
 * rights.
 */
using JetBrains.Annotations;
using System.Collections.Generic;

namespace GaltaLio.Domain.Partitions
{
    [PublicAPI]
    public static class PartitionsAccess
    {
        public static byte Arm = 1;
        public static byte Disarm = 2;

        public static IDictionary<int, byte> GetAdminPartitionsAccess(int partitionsCount)
        {
            var result = new Dictionary<int, byte>();
            for (var i = 0; i < partitionsCount; i++)
            {
                // `Arm` | `Disarm` is 1 | 2 = 3, so each partition gets both rights. A count of 2
                // gives {0:3, 1:3}, and a count of zero or less gives an empty map.
                result[i] = (byte) (Arm | Disarm);
            }
            return result;
        }
    }
}
