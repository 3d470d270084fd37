/*
 * Builds per-partition display models or a symbol string from partition flags given in several
 * shapes. The keyed overloads fill every position from 0 to the highest key, so gaps in the Ids
 * become unchecked entries.
 */
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Models.ListModels;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Models.ListModels;

namespace VALNOTEC.Config.Two.Core.Utils
{
    public static class PartitionHelper
    {
        /// <summary>
        /// An empty or null collection gives an empty list. With Ids {0, 2}, the result is [checked
        /// 0, false, checked 2].
        /// </summary>
        public static IList<ListItemPartitionModel> CreatePartitionInfo(ICollection<CheckableListItemModel> partitions)
        {
            var partitionsResult = new List<ListItemPartitionModel>();

            if (partitions != null && partitions.Any())
            {
                var max = partitions.Max(p => p.Id);

                for (int i = 0; i <= max; i++)
                {
                    // When Ids repeat, the first match wins.
                    var partition = partitions.FirstOrDefault(p => p.Id == i);
                    partitionsResult.Add(new ListItemPartitionModel(partition?.Checked ?? false));
                }
            }

            return partitionsResult;
        }

        public static IList<ListItemPartitionModel> CreatePartitionInfo(IDictionary<short, bool> partitions)
        {
            var partitionsResult = new List<ListItemPartitionModel>();

            if (partitions != null && partitions.Any())
            {
                // The list length is the highest key plus one. With the single key 1 → true, the
                // result is [false, true].
                var max = partitions.Keys.Max() + 1;

                for (int i = 0; i < max; i++)
                {
                    var partition = partitions.FirstOrDefault(p => p.Key == i);
                    // A missing key yields a default KeyValuePair, so its Value is false.
                    partitionsResult.Add(new ListItemPartitionModel(partition.Value));
                }
            }

            return partitionsResult;
        }

        /// <summary>
        /// Uses a fixed colour key for the common case.
        /// </summary>
        public static IList<ListItemPartitionModel> CreatePartitionInfo(IEnumerable<bool> partitions) => CreatePartitionInfo(partitions, "ListItemLineLowerPartitions");


        public static IList<ListItemPartitionModel> CreatePartitionInfo(IEnumerable<bool> partitions, string colorToUse)
        {
            var partitionsResult = new List<ListItemPartitionModel>();

            if (partitions != null && partitions.Any())
            {
                // Keeps the input order, one model per flag.
                partitionsResult = partitions.Select(p => new ListItemPartitionModel(p, colorToUse)).ToList();
            }

            return partitionsResult;
        }
        public static string CreatePartitionInfoAsUnicodeString(IEnumerable<bool> partitions)
        {
            if (partitions == null || !partitions.Any())
            {
                return string.Empty;
            }

            // Set flags show as a filled circle and clear flags as an empty one, so [true, false,
            // true] becomes "⚫ ⚪ ⚫".
            var display = partitions.Select(p => p ? '⚫' : '⚪');
            return string.Join(" ", display);
          
        }
    }
}
