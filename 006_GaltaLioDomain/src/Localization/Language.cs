/*
 * Plain holder for a language's Name and Shortcut that displays as its Name.
 */
namespace GaltaLio.Domain.Localization
{
    public class Language
    {
        public string Name { get; set; }
        public string Shortcut { get; set; }

        public override string ToString()
        {
            return Name;
        }
    }
}
