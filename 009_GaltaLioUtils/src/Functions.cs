using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using GaltaLio.Resources;
using GaltaLio.Utils.Attributes;
using Newtonsoft.Json;

namespace GaltaLio.Utils
{
    public static class Functions
    {
        [Flags]
        public enum BitFlag : ulong
        {
            FLAG_0 = 1,
            FLAG_1 = 2,
        }

        public static void ReplaceArrayContent(byte[] mainArray, byte[] otherArray, uint offset)
        {
            Array.Copy(otherArray, 0, mainArray, offset, otherArray.Length);
        }

        public static string FormatOutput(string jsonString)
        {
            var outputBuilder = new StringBuilder();
            char indentString = '\t';
            string newLine = "\r\n";

            bool isInsideQuotation = false;
            bool isNextCharacterEscaped = false;
            int indentationCount = 0;

            foreach (
                var character in jsonString)
            {
                if (isNextCharacterEscaped)
                {
                    isNextCharacterEscaped = false;
                    outputBuilder.Append(character);
                    continue;
                }

                if (character == '\\')
                {
                    isNextCharacterEscaped = true;
                    outputBuilder.Append(character);
                    continue;
                }

                if (character == '"')
                {
                    isInsideQuotation = !isInsideQuotation;
                    outputBuilder.Append(character);
                    continue;
                }

                if (isInsideQuotation)
                {
                    outputBuilder.Append(character);
                    continue;
                }

                switch (character)
                {
                    case ',':
                        outputBuilder.Append(character);
                        outputBuilder.Append(newLine);
                        outputBuilder.Append(indentString, indentationCount);
                        break;

                    case '[':
                    case '{':
                        outputBuilder.Append(character);
                        outputBuilder.Append(newLine);
                        outputBuilder.Append(indentString, ++indentationCount);
                        break;

                    case ']':
                    case '}':
                        outputBuilder.Append(newLine);
                        outputBuilder.Append(indentString, --indentationCount);
                        outputBuilder.Append(character);
                        break;

                    case ':':
                        outputBuilder.Append(character);
                        outputBuilder.Append(indentString);
                        break;

                    default:
                        outputBuilder.Append(character);
                        break;
                }
            }

            return outputBuilder.ToString();
        }

        public static long GetNumberInRange(long value, long minValue, long maxValue)
        {
            if (value < minValue)
            {
                return minValue;
            }

            if (value > maxValue)
            {
                return maxValue;
            }

            return value;
        }

        public static bool IsOnlyDigits(this string text)
        {
            var regex = new Regex(@"^\d+$");
            return regex.IsMatch(text);
        }

        public static bool IsOnlyDigitsEmptyable(string text)
        {
            return string.IsNullOrEmpty(text) || IsOnlyDigits(text);
        }

        public static bool IsDcCidCode(string text)
        {
            var regex = new Regex(@"^[13]{1}-[0-9]{3}-[0-9]{2}-[0-9]{3}$");
            return string.IsNullOrEmpty(text) || regex.IsMatch(text);
        }

        public static bool IsOnlyDcCidCharacters(string text)
        {
            var regex = new Regex(@"^[\-\d]+$");
            return string.IsNullOrEmpty(text) || regex.IsMatch(text);
        }

        public static bool IsFloatingNumber(string text, uint maxDecimals = 1)
        {
            if (maxDecimals == 0)
                return IsOnlyDigits(text);

            if (IsOnlyDigits(text))
                return true;

            var regex = new Regex("^\\d+\\.\\d{1," + maxDecimals + "}$");
            return regex.IsMatch(text);
        }

        public static bool IsFloatingNumber(string text, out string parsedText, int maxDecimals = -1)
        {
            parsedText = null;
            double parsedNumber;
            var isFloatingNumber = Double.TryParse(text,
                NumberStyles.AllowDecimalPoint | NumberStyles.AllowLeadingSign | NumberStyles.AllowLeadingWhite | NumberStyles.AllowTrailingWhite,
                CultureInfo.GetCultureInfo("en-US"), out parsedNumber);
            if (isFloatingNumber && maxDecimals >= 0 && !Functions.IsFloatingNumber(text, (uint)maxDecimals))
            {
                parsedText = Math.Round(parsedNumber, maxDecimals).ToString();
            }
            return isFloatingNumber;
        }

        public static bool IsOnlyHexCharacters(string text)
        {
            var regex = new Regex(@"^[\da-fA-F]+$");
            return regex.IsMatch(text);
        }

        public static bool IsOnlyPhoneCharacters(string text)
        {
            var regex = new Regex(@"^[\+\d]+$");
            return regex.IsMatch(text);
        }

        public static bool IsCodeText(string text)
        {
            var regex = new Regex(@"^\d{4,7}$");
            return regex.IsMatch(text);
        }

        public static bool IsLongCodeText(string text)
        {
            var regex = new Regex(@"^\d{6,7}$");
            return regex.IsMatch(text);
        }

        public static bool IsHexCodeText(string text)
        {
            var regex = new Regex(@"^[\da-fA-F]{4}$");
            return regex.IsMatch(text);
        }

        public static bool IsSiaIpAccountCodeText(string text)
        {
            var regex = new Regex(@"^[\da-fA-F]{1,15}$");
            return regex.IsMatch(text);
        }

        public static bool IsValidBasicText(string text)
        {
            var regex = new Regex(@"^\s+.*$"); // not begin with whitepsace
            return !regex.IsMatch(text) && !string.IsNullOrEmpty(text);
        }

        public static bool IsValidPort(string text)
        {
            var regex = new Regex(@"^\d+$");
            int port;
            return regex.IsMatch(text) && int.TryParse(text, out port) && !(port > 65535);
        }

        public static bool IsValidMcc(string text)
        {
            var regex = new Regex(@"^\d{3}$");
            return regex.IsMatch(text) && text != "000";
        }

        public static bool IsValidMnc(string text)
        {
            var regex = new Regex(@"^\d{2,3}$");
            return regex.IsMatch(text);
        }

        public static bool IsValidEncryptionKey(this string text, int correctLength)
        {
            var regex = new Regex(@"^[\da-fA-F]{MAX_SIZE}$".Replace("MAX_SIZE", correctLength.ToString()));
            return regex.IsMatch(text);
        }

        public static bool IsValidEncryptionKey(this string text, int minLength, int maxLength)
        {
            var regex =
                new Regex(@"^[\da-fA-F]{MIN_SIZE,MAX_SIZE}$".Replace("MAX_SIZE", maxLength.ToString())
                    .Replace("MIN_SIZE", minLength.ToString()));
            return regex.IsMatch(text);
        }

        public static bool IsWirelessDeviceSerialNumberCharacter(string text)
        {
            text = text.ToUpper();
            var regex = new Regex(@"^[\dA-F]+$");
            return regex.IsMatch(text);
        }

        public static uint StringToWirelessDeviceSerialNumber(string value)
        {
            var sn = 0U;
            switch (value.Length)
            {
                case 7:
                    sn = IsOnlyHexCharacters(value) ? Convert.ToUInt32(value, 16) : 0;
                    break;

                case 9:
                    sn = IsOnlyDigits(value) ? Convert.ToUInt32(value) : 0;
                    break;
            }
            return sn;
        }

        public static string WirelessDeviceSerialNumberToString(this uint value, bool addPrefix = false)
        {
            var result = "";
            if (value > 0)
            {
                if ((value & 0xF0000000) > 0)
                {
                    result = value.ToString();
                }
                else if ((value & 0x0F000000) > 0)
                {
                    result = value.ToString("X7");
                    if (addPrefix)
                    {
                        result = "0x" + result;
                    }
                }
                else throw new ArgumentException(value.ToString("X7"));
            }

            return result;
        }

        public static int SerialNumberLength(uint serial)
        {
            if ((serial & 0xF0000000) == 0)
            {
                return 7;
            }
            return 9;
        }

        public static bool IsPhoneNumber(this string text)
        {
            var regex = new Regex(@"^\+?\d+$");
            return regex.IsMatch(text);
        }

        public static bool IsPhoneNumberEmptyable(string text)
        {
            return string.IsNullOrEmpty(text) || IsPhoneNumber(text);
        }

        public static byte[] ReadAllBytes(this BinaryReader reader)
        {
            using (var ms = new MemoryStream())
            {
                const int bufferSize = 4096;
                byte[] buffer = new byte[bufferSize];
                int count;
                while ((count = reader.Read(buffer, 0, buffer.Length)) != 0)
                    ms.Write(buffer, 0, count);
                return ms.ToArray();
            }
        }

        // http://stackoverflow.com/questions/1415140/can-my-enums-have-friendly-names
        public static string GetAttributeDescription(this Enum en)
        {
            Type type = en.GetType();

            var memInfo = type.GetMember(en.ToString());

            if (memInfo.Length > 0)
            {
                var attrs = memInfo[0].GetCustomAttributes(typeof(DescriptionAttribute), true);

                if (attrs.Length > 0)
                {
                    var attrPar = attrs[0] as DescriptionParametrizedAttribute;
                    if (attrPar != null)
                    {
                        var baseDescription = Resource.ResourceManager.GetString(attrPar.Description) ??
                                              attrPar.Description;
                        var pairs = attrPar.Data;
                        var descriptionWithParams = baseDescription;
                        for (var i = 0; i < pairs.Length; ++i)
                        {
                            descriptionWithParams = descriptionWithParams.Replace("{" + i + "}", pairs[i]);
                        }
                        return descriptionWithParams;
                    }
                    return ((DescriptionAttribute)attrs[0]).Description;
                }
            }
            return en.ToString();
        }

        public static bool GetAttributeDelayed(this Enum en)
        {
            Type type = en.GetType();

            var memInfo = type.GetMember(en.ToString());

            if (memInfo.Length > 0)
            {
                var attrs = memInfo[0].GetCustomAttributes(typeof(DelayedAttribute), false);

                if (attrs.Length > 0)
                {
                    return true;
                }
            }
            return false;
        }

        // http://stackoverflow.com/questions/1415140/can-my-enums-have-friendly-names
        public static string GetOsmDeviceType(this Enum en)
        {
            Type type = en.GetType();

            var memInfo = type.GetMember(en.ToString());

            if (memInfo.Length > 0)
            {
                var attrs = memInfo[0].GetCustomAttributes(typeof(OsmDeviceTypeAttribute), false);

                if (attrs.Length > 0)
                {
                    return (attrs.SingleOrDefault() as OsmDeviceTypeAttribute).Name;
                }
            }
            return string.Empty;
        }

        public static uint ReverseBytes(this uint value)
        {
            if (BitConverter.IsLittleEndian)
            {
                var bytes = BitConverter.GetBytes(value);
                Array.Reverse(bytes);
                value = BitConverter.ToUInt32(bytes, 0); ;
            }
            return value;
        }

        public static ulong BytesToValue(byte[] data)
        {
            ulong value = 0;
            for (int i = 0; i < data.Length; i++)
            {
                value |= ((ulong)data[i] << (i * 8));
            }
            return value;
        }

        public static string ValueToPercentString(this int value, bool emptyIfZero = false)
        {
            return emptyIfZero && value == 0 ? string.Empty
                : (Thread.CurrentThread.CurrentUICulture.Name == "tr-TR" // or any other language that puts percentage in front
                ? "%" + value
                : value + "%"); // default
        }

        public static bool CheckBitmask(this uint flags, uint bitMask)
        {
            return (flags & bitMask) != 0;
        }

        public static uint SetBitmask(this uint flags, uint bitMask, bool value)
        {
            if (value)
            {
                return flags | bitMask;
            }
            return flags & ~bitMask;
        }

        public static bool GetBit(this byte b, int bitNumber)
        {
            return (b & (1 << bitNumber)) != 0;
        }

        public static bool IsAvialableCode(string code, string checkCode)
        {
            if (IsCodeText(checkCode) == false)
            {
                return true;
            }

            char lastDigit = code.Last();
            string prevCode = code.Remove(code.Length - 1) + DigitPrev(lastDigit);
            string nextCode = code.Remove(code.Length - 1) + DigitNext(lastDigit);

            return !(string.Equals(code, checkCode) ||
                     string.Equals(prevCode, checkCode) ||
                     string.Equals(nextCode, checkCode));
        }

        private static char DigitNext(char digit)
        {
            if (digit == '9')
            {
                return '0';
            }

            return ++digit;
        }

        private static char DigitPrev(char digit)
        {
            if (digit == '0')
            {
                return '9';
            }

            return --digit;
        }

        public static string HtmlEscape(this string xml)
        {
            return
                xml.Replace("&", "&amp;")
                .Replace("<", "&lt;")
                .Replace(">", "&gt;")
                .Replace("\"", "&quot;")
                .Replace("'", "&apos;");
        }

        public static int GetNearestValueElement(IEnumerable<int> keys, int element, out bool foundExact)
        {
            foundExact = false;
            var closestElement = keys.First();
            foreach (var key in keys)
            {
                if (key == element)
                {
                    foundExact = true;
                    return key;
                }
                if (key > element)
                {
                    var deltaNew = Math.Abs(key - element);
                    var deltaOld = Math.Abs(closestElement - element);
                    return deltaNew < deltaOld ? key : closestElement;
                }
                closestElement = key;
            }
            return keys.Last();
        }

        public static string EnumDescriptionToString(this object value)
        {
            return EnumDescriptionToString(value, CultureInfo.CurrentCulture);
        }

        public static string EnumDescriptionToString(this object value, CultureInfo culture)
        {
            if (value == null)
            {
                return string.Empty;
            }

            var enumValue = value as Enum;
            if (enumValue != null)
            {
                var key = Functions.GetAttributeDescription(enumValue);
                var resourceString = Resource.ResourceManager.GetString(key, culture);

                return string.IsNullOrEmpty(resourceString) ? key : resourceString;
            }

            return value.ToString();
        }

        public static string AddedTextToFixedByteLength(
            string baseText,
            string addedText,
            int selectionStart,
            int selectionLength,
            int allowedByteLength)
        {
            var result = baseText;
            try
            {
                var newText = baseText
                    .Remove(selectionStart, selectionLength)
                    .Insert(selectionStart, addedText);

                var bytes = ShortenStringAsBytes(Encoding.UTF8.GetBytes(newText), allowedByteLength);
                result = Encoding.UTF8.GetString(bytes);
            }
            catch
            {
                // you can't trust Arguments, so don't do anything if so - all this function does is adjust the text to byte size
            }

            return result;
        }

        public static byte[] ShortenStringAsBytes(byte[] stringBytes, int allowedLength)
        {
            if (allowedLength < 0)
            {
                return new byte[0];
            }
            while (stringBytes.Length > allowedLength)
            {
                var text = Encoding.UTF8.GetString(stringBytes);
                var shortenedText = text.Substring(0, text.Length - 1);
                stringBytes = Encoding.UTF8.GetBytes(shortenedText);
            }

            return stringBytes;
        }

        public static string ShortenStringToByteSize(this string text, int byteCount)
        {
            var bytes = ShortenStringAsBytes(Encoding.UTF8.GetBytes(text), byteCount);
            return Encoding.UTF8.GetString(bytes);
        }

        public static string ConcatWith(this object[] textData, string separator)
        {
            return string.Join(separator, textData);
        }

        public static string AddBoldTagsToString(string text, string pattern)
        {
            var boldOpenTag = "<b>";
            var boldCloseTag = "</b>";
            var index = 0;
            while (true)
            {
                index = text.ToLower().IndexOf(pattern.ToLower(), index, StringComparison.Ordinal);
                if (index == -1)
                {
                    break;
                }

                text = text.Insert(index, boldOpenTag);
                index += boldOpenTag.Length + pattern.Length;
                text = text.Insert(index, boldCloseTag);
                index += boldCloseTag.Length;
            }
            return text;
        }

        public static string EncloseInQuotations(this string text)
        {
            char quote = '"';
            // src http://stackoverflow.com/a/11432304
            text = text.Replace(string.Format("{0}", quote), string.Format("{0}{0}", quote));
            return string.Format("{0}{1}{0}", quote, text);
        }

        public static string GetFirstNumber(string data, bool hexAllowed, bool decimalPointAllowed, out int charsRead, out bool hexSet)
        {
            return GetFirstNumber(data, hexAllowed, decimalPointAllowed, false, out charsRead, out hexSet);
        }

        public static string GetFirstNumber(string data, bool hexAllowed, bool decimalPointAllowed, bool continueToEnd, out int charsRead, out bool hexSet)
        {
            hexSet = false;
            var result = string.Empty;

            for (var i = 0; i < data.Length; i++)
            {
                var character = data[i];
                if (char.IsDigit(character))
                {
                    result += character;
                }
                else if (decimalPointAllowed && character == '.')
                {
                    result += character;
                }
                else if (hexAllowed && hexSet && character >= 'A' && character <= 'F')
                {
                    result += character;
                }
                else
                {
                    if (!hexAllowed)
                    {
                        if (!continueToEnd)
                        {
                            break;
                        }
                        if (result.Length > 0)
                        {
                            break;
                        }
                    }
                    else if (character == 'x' && result == "0" && !hexSet)
                    {
                        result = string.Empty;
                        hexSet = true;
                    }
                    else if (!continueToEnd || result.Length > 0)
                    {
                        break;
                    }
                }
            }

            if (result.Length == 0)
                throw new FormatException("No number found");

            charsRead = result.Length;
            return result;
        }

        public static int GetFirstNumberInt(string data, out int charsRead, bool hexAllowed = false, bool continueToEnd = false)
        {
            bool hexSet;
            return int.Parse(GetFirstNumber(data, hexAllowed, false, continueToEnd, out charsRead, out hexSet),
                hexSet ? NumberStyles.HexNumber : NumberStyles.Integer, CultureInfo.InvariantCulture);
        }

        public static uint GetFirstNumberUnsignedInt(string data, out int charsRead, bool continueToEnd = false)
        {
            bool hexSet;
            return uint.Parse(GetFirstNumber(data, false, false, continueToEnd, out charsRead, out hexSet),
                NumberStyles.AllowLeadingWhite | NumberStyles.AllowTrailingWhite, CultureInfo.InvariantCulture);
        }

        public static double GetFirstNumberDouble(string data, out int charsRead, bool continueToEnd = false)
        {
            bool hexSet;
            return double.Parse(GetFirstNumber(data, false, true, continueToEnd, out charsRead, out hexSet),
                NumberStyles.Float, CultureInfo.InvariantCulture);
        }

        public static uint GetPartitionsMask(this IDictionary<short, bool> partitions)
        {
            uint mask = 0;
            for (short i = 0; i < partitions.Count; i++)
            {
                mask = partitions.Keys.Contains(i) && partitions[i] ? (mask | (uint)(1 << i)) : (mask & ~(uint)(1 << i));
            }
            return mask;
        }

        public static string GetEscapedString(string text, IEnumerable<char> chars)
        {
            if (chars.Contains('\\'))
            {
                text = text.Replace(@"\", @"\\");
            }
            foreach (var c in chars.Except(new[] { '\\' }))
            {
                text = text.Replace(string.Format("{0}", c), string.Format(@"\{0}", c));
            }
            return text;
        }

        public static string GetUnEscapedString(string text, IEnumerable<char> chars)
        {
            foreach (var c in chars)
            {
                text = text.Replace(string.Format(@"\{0}", c), string.Format("{0}", c));
            }
            return text;
        }

        public static IEnumerable<TSource> DifferenceWith<TSource>(this IEnumerable<TSource> first,
                                                                   IEnumerable<TSource> second)
        {
            var firstDiff = first.Where(elem => !second.Contains(elem));
            var secondDiff = second.Where(elem => !first.Contains(elem));
            return firstDiff.Concat(secondDiff).Distinct();
        }

        public static string ToCorrectCidCode(string tcpEncryptionKey, int correctSize)
        {
            return (tcpEncryptionKey + (tcpEncryptionKey.Length % 2 != 0 ? "0" : string.Empty) + string.Concat(Enumerable.Repeat("20", correctSize))).Substring(0, correctSize);
        }

        public static bool ContainsAll<TSource>(this IEnumerable<TSource> first, IEnumerable<TSource> second)
        {
            if (first.Count() < second.Distinct().Count())
            {
                return false;
            }

            foreach (var item in second)
            {
                if (!first.Contains(item))
                {
                    return false;
                }
            }

            return true;
        }

        public static TimeSpan MilisecondsToTimeSpan(int miliseconds)
        {
            return new TimeSpan(0, 0, 0, 0, miliseconds);
        }

        public static string LongDateTimeString(this DateTime time)
        {
            return time.ToString("HH:mm:ss.fff");
        }

        // ReSharper disable once InconsistentNaming
        [ExcludeFromCodeCoverage]
        public static void MemoryDump(byte[] bytes)
        {
#if DEBUG
            var sb = new StringBuilder();
            var tempLength = bytes.Length;
            sb.AppendLine("Length: " + tempLength.ToString("X4"));

            var chars = "";
            var index = 0;
            while (index < tempLength)
            {
                if (index % 32 == 0)
                    sb.Append(index.ToString("X4") + " : ");
                var tempByte = bytes[index];
                sb.Append(tempByte.ToString("X2") + " ");
                index++;

                if (index % 8 == 0) sb.Append(" ");

                chars += ((tempByte >= 32) && (tempByte <= 127)) ? ((char)tempByte).ToString() : ".";

                if (index % 32 == 0)
                {
                    sb.AppendLine(": " + chars);
                    chars = "";
                }
            }

            if (chars != "")
            {
                var f = 32 - (tempLength % 32);
                index = 0;
                while (index < f)
                {
                    sb.Append("   ");
                    index++;
                }
                index = 0;
                while (index < f / 8)
                {
                    sb.Append(" ");
                    index++;
                }
                sb.AppendLine(" : " + chars);
            }
            Debug.WriteLine(sb.ToString());
#endif
        }

        [ExcludeFromCodeCoverage]
        public static string GetMemoryDump(byte[] bytes)
        {
            var sb = new StringBuilder();
            var tempLength = bytes.Length;
            sb.AppendLine("Length: " + tempLength.ToString("X4"));

            var chars = "";
            var index = 0;
            while (index < tempLength)
            {
                if (index % 32 == 0)
                    sb.Append(index.ToString("X4") + " : ");
                var tempByte = bytes[index];
                sb.Append(tempByte.ToString("X2") + " ");
                index++;

                if (index % 8 == 0) sb.Append(" ");

                chars += ((tempByte >= 32) && (tempByte <= 127)) ? ((char)tempByte).ToString() : ".";

                if (index % 32 == 0)
                {
                    sb.AppendLine(": " + chars);
                    chars = "";
                }
            }

            if (chars != "")
            {
                var f = 32 - (tempLength % 32);
                index = 0;
                while (index < f)
                {
                    sb.Append("   ");
                    index++;
                }
                index = 0;
                while (index < f / 8)
                {
                    sb.Append(" ");
                    index++;
                }
                sb.AppendLine(" : " + chars);
            }

            return sb.ToString();
        }

        public static int ChangeAsPercent(double data, double dataSize)
        {
            return Math.Max(Math.Min((int)(data * 100 / dataSize), 100), 0);
        }

        public static string StripMarks(this string templateString, bool cleanExcessiveWhiteSpace = true)
        {
            // Remove any marks
            var staleRegex = new Regex(@"{[\d]}");
            templateString = staleRegex.Replace(templateString, "");

            if (cleanExcessiveWhiteSpace)
            {
                // Remove excessive whitespace
                var spaceRegex = new Regex(@"[\t ]+");
                templateString = spaceRegex.Replace(templateString, " ");
                // Clean off beginnings and ends of params
                templateString = templateString.Replace(" )", ")");
                templateString = templateString.Replace("( ", "(");
            }

            // If server return excessively many whitespace start and end, things get dropped off.
            // To avoid that, we trim anything
            return templateString.Trim();
        }

        public static string StringClone(this string baseString, bool emptyIfNull = false)
        {
            if (baseString == null)
            {
                return emptyIfNull ? string.Empty : null;
            }
            return string.Copy(baseString);
        }

        public static T GetFirstAttributeOfType<T>(this Enum enumVal) where T : Attribute
        {
            var attrs = enumVal.GetType().GetMember(enumVal.ToString())[0].GetCustomAttributes(typeof(T), false);
            return attrs.Length > 0 ? (T)attrs[0] : null;
        }

        public static ICollection<string> GetAllAsciiCharacters()
        {
            var allAsciiCharacters = new List<string>();
            for (var i = 0; i < 256; i++)
            {
                var isPrintable = char.GetUnicodeCategory((char)i) != UnicodeCategory.Control &&
                                  char.GetUnicodeCategory((char)i) != UnicodeCategory.SpaceSeparator;
                allAsciiCharacters.Add(i + " - \\" + ((byte)i).ToHexString() + (isPrintable ? " (" + ((char)i) + ")" : ""));
            }
            return allAsciiCharacters;
        }

        public static int GetInt(byte[] array, int offset)
        {
            if (offset + 4 <= array.Length)
            {
                return (array[offset] << 24) +
                           (array[offset + 1] << 16) +
                           (array[offset + 2] << 8) +
                           array[offset + 3];
            }
            return 0;
        }

        public static int GetShort(byte[] array, int offset)
        {
            if (offset + 2 <= array.Length)
            {
                return (array[offset] << 8) + array[offset + 1];
            }
            return 0;
        }

        public static int GetByte(byte[] array, int offset)
        {
            if (offset + 1 <= array.Length)
            {
                return array[offset];
            }
            return 0;
        }

        public static byte[] SetInt(byte[] array, int offset, int value)
        {
            if (offset + 3 < array.Length)
            {
                array[offset] = (byte)((value >> 24) & 0xFF);
                array[offset + 1] = (byte)((value >> 16) & 0xFF);
                array[offset + 2] = (byte)((value >> 8) & 0xFF);
                array[offset + 3] = (byte)(value & 0xFF);
            }
            return array;
        }

        public static byte[] SetShort(byte[] array, int offset, short value)
        {
            if (offset + 1 < array.Length)
            {
                array[offset] = (byte)((value >> 8) & 0xFF);
                array[offset + 1] = (byte)(value & 0xFF);
            }
            return array;
        }

        public static byte[] SetByte(byte[] array, int offset, byte value)
        {
            if (offset < array.Length)
            {
                array[offset] = value;
            }
            return array;
        }

        public static string RemoveSpecialCharacters(string str)
        {
            return Regex.Replace(str, @"[\\/:?""<>|]+", "", RegexOptions.Compiled);
        }

        public static void Replace(this byte[] array, int offset, byte[] fragment)
        {
            for (int i = offset, j = 0; i < array.Length && j < fragment.Length; i++, j++)
            {
                array[i] = fragment[j];
            }
        }

        public static string CreateDialogFilter(IEnumerable<string> filters)
        {
            if (filters != null && filters.Any())
            {
                return string.Join("|", filters);
            }
            return string.Empty;
        }

        public static string GetExtensionFromFilters(IEnumerable<string> filters, int index)
        {
            if (filters == null || !filters.Any() || index < 0 || index >= filters.Count())
            {
                return string.Empty;
            }

            var result = filters.ElementAt(index); // list of extensions
            result = result.Split('.').LastOrDefault(); // list of single extension parts
            return string.IsNullOrEmpty(result) ? string.Empty : "." + result;
        }

        /// <summary>
        /// Finds first key, that has the queried value (slow - iterates though full list)
        /// </summary>
        public static T KeyByValue<T, W>(this ICollection<KeyValuePair<T, W>> dict, W val)
        {
            var key = default(T);
            foreach (var pair in dict)
            {
                if (EqualityComparer<W>.Default.Equals(pair.Value, val))
                {
                    key = pair.Key;
                    break;
                }
            }
            return key;
        }

        /// <summary>
        ///     <para>Formats a named text using { and } placeholders with variables</para>
        ///     <para>Index of variable is represented by number inside of {}. Set it to 0 to start from beginning.</para>
        /// </summary>
        public static string FormatTemplateWith(this string element, params object[] data)
        {
            return FormatTemplateWithIndexed(element, 0, data);
        }

        /// <summary>
        ///     <para>Formats a named text using { and } placeholders with variables</para>
        ///     <para>Index of first variable is represented by number inside of {}. You can modify it by using startIndex parameter.</para>
        /// </summary>
        public static string FormatTemplateWithIndexed(this string element, int startIndex, params object[] data)
        {
            if (element == null || element == string.Empty)
            {
                return element;
            }
            var output = element;
            var index = startIndex;
            foreach (var variable in data)
            {
                output = output.Replace(string.Format("{{{0}}}", index), string.Format("{0}", variable));
                ++index;
            }
            output = output.Replace(@"\n", "\n");
            output = output.Replace(@"\r", "\r");
            output = output.Replace(@"\t", "\t");
            return output;
        }

        public static string PhoneNumberToEC1Format(string phoneNumber, int outputId, int itemIndex)
        {
            if (Functions.IsPhoneNumber(phoneNumber))
            {
                return phoneNumber;
            }
            if (itemIndex > 10 && itemIndex < 0)
            {
                throw new ArgumentOutOfRangeException();
            }
            var boardLetter = (char)('A' + outputId);
            return string.Format("{0}{1:00}", boardLetter, itemIndex);
        }

        public static string ParseRestContent(string content)
        {
            if (content == null)
            {
                return string.Empty;
            }
            return content.Replace(@":\", ": ").Replace(@",\", ", ").Replace(@"\""", @"""");
        }

        public static bool IsComPort(string text)
        {
            var regex = new Regex(@"^COM\d+$");
            return regex.IsMatch(text);
        }
    }
}
