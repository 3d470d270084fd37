/*
 * Fixes the offsets of a memory image: the primary choice record at 0x0000, the backup at 0x0100
 * and the first config at 0x0200. Holds the two choices and two configs.
 */
using Newtonsoft.Json;

namespace GaltaLio.Domain.MemoryMap
{
    public class MemoryMap
    {
        public static readonly byte MemoryEmptyValue = 0xFF;

        // Choice
        public static readonly uint PrimaryConfigChoiceOffset = 0x0000;
        /// <summary>
        /// Static initializers run in text order, so each offset must stay below the field it adds
        /// to. Moved above, FirstConfigOffset would read a zero BackupConfigChoiceOffset and become
        /// 0x0100.
        /// </summary>
        public static readonly uint BackupConfigChoiceOffset = PrimaryConfigChoiceOffset + 0x0100;

        // FirstConfigOffset
        public static readonly uint FirstConfigOffset = BackupConfigChoiceOffset + 0x0100;

        public ConfigChoice PrimaryConfigChoice { get; set; }
        public ConfigChoice BackupConfigChoice { get; set; }
        public Config FirstConfig { get; set; }
        public Config SecondConfig { get; set; }
    }
}
