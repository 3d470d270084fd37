/*
 * Pairs a piece of text with a color given as a hex string.
 */
namespace GaltaLio.Models
{
    public class ColoredText
    {
        public string Text { get; set; }

        public string ColorHexString { get; set; }
    }
}
