/*
 * Lists the firmware families of a pack under a version string and finds file entries by their
 * path.
 */
namespace GaltaLio.Models
{
    using System;
    using System.Collections.Generic;

    public class FirmwarePackManifest
    {
        public string Version { get; set; }

        public IList<FirmwarePackFamily> Familes { get; set; }

        /// <summary>
        /// Walks each family's files in order and returns the first entry whose FilePath equals the
        /// path, ignoring case. It returns null when no family holds that path.
        /// </summary>
        public FirmwarePackFile FirmwareFileEntryFromPath(string path)
        {
            foreach (FirmwarePackFamily f in this.Familes)
            {
                foreach (FirmwarePackFile ff in f.Files)
                {
                    if (ff.FilePath.Equals(path, StringComparison.OrdinalIgnoreCase))
                    {
                        return ff;
                    }
                }
            }

            return null;
        }

        public override string ToString()
        {
            return string.Format("FirmwareManifest v{0} ({1} families)", this.Version, this.Familes.Count);
        }
    }
}
