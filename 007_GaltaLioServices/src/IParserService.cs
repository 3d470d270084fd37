/*
 * Splits text into sections, with the delimiter, escape and end characters exposed as read-only
 * properties.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Snap.Packets;

namespace GaltaLio.Services
{
    public interface IParserService
    {
        char StringStartChar { get; }
        char StringEndChar { get; }
        char SectionChar { get; }
        char EscapeChar { get; }
        char[] EscapedChars { get; }
        char DataEndChar { get; }
        IList<string> GetSections(string data);
        /// <summary>
        /// Same as GetSections(string), but also reports through charsRead how many characters of
        /// data were read.
        /// </summary>
        IList<string> GetSections(string data, out int charsRead);
        SectionValue GetSection(string data);
    }
}
