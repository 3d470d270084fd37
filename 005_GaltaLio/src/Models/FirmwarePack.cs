/*
 * Pairs a firmware manifest with the loaded file contents, keyed by the manifest's file entries.
 */
namespace GaltaLio.Models
{
    using System;
    using System.Collections.Generic;

    public class FirmwarePack
    {
        public FirmwarePack(FirmwarePackManifest manifest, IReadOnlyDictionary<FirmwarePackFile, byte[]> files)
        {
            this.Manifest = manifest;
            this.FirmwareFiles = files;
        }

        public FirmwarePackManifest Manifest { get; private set; }

        public IReadOnlyDictionary<FirmwarePackFile, byte[]> FirmwareFiles { get; private set; }

        /// <summary>
        /// Scans the entries in dictionary order and returns the bytes of the first one whose
        /// IdReferenceKey matches, ignoring case. It returns null when nothing matches.
        /// </summary>
        public byte[] FirmwareFileDataByReferenceKey(string idReferenceKey)
        {
            foreach (var ff in FirmwareFiles)
            {
                if (ff.Key.IdReferenceKey.Equals(idReferenceKey, StringComparison.OrdinalIgnoreCase))
                {
                    return ff.Value;
                }
            }

            return null;
        }

        /// <summary>
        /// Shows the manifest's own text and the number of loaded files.
        /// </summary>
        public override string ToString()
        {
            return string.Format("FirmwarePack: [{0}] ({1} firmware files)", Manifest, FirmwareFiles.Count);
        }
    }
}
