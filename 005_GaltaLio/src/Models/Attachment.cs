/*
 * Carries one attached file as its raw bytes and a file name.
 */
namespace GaltaLio.Models
{
    public class Attachment
    {
        public byte[] Data { get; set; }

        public string FileName { get; set; }
    }
}
