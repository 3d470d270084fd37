/*
 * Groups firmware file entries under a family type; ToString reports the type and the file count.
 */
namespace GaltaLio.Models
{
    using System.Collections.Generic;

    public class FirmwarePackFamily
    {
        public string FamilyType { get; set; }

        public IList<FirmwarePackFile> Files { get; set; }

        public override string ToString()
        {
            return string.Format("FirmwareFamily {0} ({1} files)", this.FamilyType, this.Files.Count);
        }
    }
}
