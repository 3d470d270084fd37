/*
 * Maps file extensions, dot included, to the FileExtension enum and back; both tables list the
 * same nine pairs and must be kept matching for round trips to work.
 */
using GaltaLio.Models;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace GaltaLio.Services
{
    public static class FileExtensions
    {
        /// <summary>
        /// Expression-bodied, so each access builds a fresh dictionary; keys use the default
        /// case-sensitive comparison, so ".EMI" is not found.
        /// </summary>
        public static ReadOnlyDictionary<string, FileExtension> StringToType => new ReadOnlyDictionary<string, FileExtension>(new Dictionary<string, FileExtension>
        {
            {".emi", FileExtension.Emi},
            {".cmi", FileExtension.Cmi},
            {".efi", FileExtension.Efi},
            {".efi2", FileExtension.Efi2},
            {".efiz", FileExtension.Efiz},
            {".tmp", FileExtension.Tmp},
            {".elg", FileExtension.Elg},
            {".csv", FileExtension.Csv},
            {".log", FileExtension.Log},
        });

        public static ReadOnlyDictionary<FileExtension, string> TypeToString => new ReadOnlyDictionary<FileExtension, string>(new Dictionary<FileExtension, string>
        {
            {FileExtension.Emi, ".emi"},
            {FileExtension.Cmi, ".cmi"},
            {FileExtension.Efi, ".efi"},
            {FileExtension.Efi2, ".efi2"},
            {FileExtension.Efiz, ".efiz"},
            {FileExtension.Tmp, ".tmp"},
            {FileExtension.Elg, ".elg"},
            {FileExtension.Csv, ".csv"},
            {FileExtension.Log, ".log"}
        });
    }
}
