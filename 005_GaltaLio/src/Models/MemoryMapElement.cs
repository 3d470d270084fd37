/*
 * One memory map entry, given as a type name, an index and a value string.
 */
namespace GaltaLio.Models
{
    public class MemoryMapElement
    {
        public string Type { get; set; }
        public int Index { get; set; }
        public string Value { get; set; }
    }
}
