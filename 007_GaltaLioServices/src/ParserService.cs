/*
 * Splits delimited text into sections. Commas separate sections, a semicolon ends the data, and
 * double quotes enclose strings in which both are literal. Inside a string a backslash escapes a
 * quote or a backslash. Quote characters stay in the section text.
 */
namespace GaltaLio.Services
{
    using System;
    using System.Collections.Generic;
    using System.Linq;

    using GaltaLio.Domain.Device;
    using GaltaLio.Domain.Snap.Packets;

    public class ParserService : IParserService
    {
        public char StringStartChar => '"';

        public char StringEndChar => '"';

        public char SectionChar => ',';

        public char EscapeChar => '\\';

        public char DataEndChar => ';';

        /// <summary>
        /// A new array is built on every access.
        /// </summary>
        public char[] EscapedChars => new[] { StringStartChar, StringEndChar, EscapeChar };

        public IList<string> GetSections(string data)
        {
            int notUsed;
            return GetSections(data, out notUsed);
        }

        /// <summary>
        /// charsRead counts every character consumed, including the ending semicolon. For a,"b,c";x
        /// the sections are a and "b,c", and charsRead is 8.
        /// </summary>
        public IList<string> GetSections(string data, out int charsRead)
        {
            var isLastCharEscape = false;
            var arefQuotesOpened = false;
            var curr = string.Empty;
            var sections = new List<string>();

            charsRead = 0;
            foreach (var c in data)
            {
                charsRead++;

                // A semicolon inside quotes is kept as text.
                if (c == DataEndChar && !arefQuotesOpened)
                    break;

                var normalChar = !isLastCharEscape;

                if (c == SectionChar && !arefQuotesOpened)
                {
                    sections.Add(curr);
                    curr = string.Empty;
                    continue;
                }

                // A backslash is appended like any character. If the next character is a quote or
                // backslash, the backslash is removed and that character kept; otherwise both
                // stay. "a\"b" becomes "a"b", and "a\nb" stays as written.
                if (!isLastCharEscape)
                {
                    curr += c;
                }
                else if (EscapedChars.Contains(c))
                {
                    curr = curr.Substring(0, curr.Length - 1);
                    curr += c;
                }
                else
                {
                    curr += c;
                }
                
                // An escaped character never toggles quoting or starts another escape.
                if (normalChar)
                {
                    if (!arefQuotesOpened && c == StringStartChar)
                    {
                        arefQuotesOpened = true;
                        continue;
                    }

                    if (arefQuotesOpened && c == StringEndChar)
                    {
                        arefQuotesOpened = false;
                        continue;
                    }
                    
                    // Outside quotes a backslash is an ordinary character.
                    if (arefQuotesOpened && c == EscapeChar)
                    {
                        isLastCharEscape = true;
                        continue;
                    }
                }
                
                isLastCharEscape = false;
            }

            // Empty middle sections are kept, so a,,b gives a, empty, b. A blank trailing section
            // is dropped, so "a, " gives only a.
            if (!string.IsNullOrWhiteSpace(curr))
            {
                sections.Add(curr);
            }
            
            return sections;
        }

        public SectionValue GetSection(string data)
        {
            return new SectionValue(data);
        }
    }
}
