/*
 * Describes one firmware file in a pack: the key used to look it up, its path and its version.
 */
namespace GaltaLio.Models
{
    public class FirmwarePackFile
    {
        public string IdReferenceKey { get; set; }

        public string FilePath { get; set; }

        public string FirmwareVersion { get; set; }

        public override string ToString()
        {
            return "FirmwareFile " + this.IdReferenceKey + " (" + this.FirmwareVersion + ")";
        }
    }
}
