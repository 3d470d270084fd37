/*
 * Describes one segment of a value bar: its index, length, label and raw color bytes.
 */
namespace BrabeTia.MvvmApp.Models
{
    public class ValueBarStep
    {
        public int Index { get; set; }
        public int Length { get; set; }
        public string Label { get; set; }
        public byte[] ColorData { get; set; }
    }
}
