/*
 * Extends the connection input for reading memory with a nullable mode and a service code.
 */
namespace GaltaLio.Models
{
    public class ReadMemoryInputModel : ConnectionInputModel
    {
        public int? Mode { get; set; }

        public string ServiceCode { get; set; }
    }
}
