/*
 * Pairs an integer identifier with a version number kept as a string.
 */
namespace GaltaLio.Models
{
    public class VersionBaseInfo
    {
        public int Id { get; set; }
        public string Number { get; set; }
    }
}
