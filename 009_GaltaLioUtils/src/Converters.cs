/*
 * Extension helpers convert between text, hex digits, raw bytes, bit lists and time values counted
 * in milliseconds, ten-millisecond ticks, seconds, minutes and hours. Most parsers return zero on
 * text they cannot read, while HexToBytes and AsciiStringToByte throw instead. The time
 * conversions do their arithmetic in double and then cast, which truncates toward zero.
 * ToRelativeDate turns a time difference into a phrase by looking it up in a sorted threshold
 * table. HexToUtf8 and Utf8ToHex both cut their result to maxSize, and IsCorrectHexUtf8String runs
 * text through both to check the round trip.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;

using GaltaLio.Resources;

using static GaltaLio.Utils.Constants;

namespace GaltaLio.Utils
{
    public static class Converters
    {
        private static readonly SortedList<double, Func<TimeSpan, string>> RelativeDateOffsets =
            new SortedList<double, Func<TimeSpan, string>>
        {
            {0.85,              x=>String.Format("{0:F0} {1}", x.TotalSeconds, Resource.UnitSecond)},
            {1.5,               x=> "1 " + Resource.UnitMinute},
            {50,                x=>String.Format("{0:F0} {1}", x.TotalMinutes,Resource.UnitMinute )},
            {90,                x=> "1 " + Resource.UnitHours},
            {1320,              x=>String.Format("{0:F0} {1}", x.TotalHours, Resource.UnitHours )},
            {2160,              x=> "1 " + Resource.UnitDay},
            {43200,             x=>String.Format("{0:F0} {1}", x.TotalDays,  Resource.UnitDays)},
            {69120,             x=> "1 " + Resource.UnitMonth},
            {475200,            x=>String.Format("{0:F0} {1}", x.TotalDays/30,  Resource.UnitMonths)},
            {864000,            x=> "1 " + Resource.UnitYear},
            {Double.MaxValue,   x=>String.Format("{0:F0} {1}", x.TotalDays/365, Resource.UnitYears)}
        };

        /// <summary>
        /// The size comes from the marshalled layout, so the array matches what native code would
        /// see rather than the managed object's layout.
        /// </summary>
        public static byte[] ToBytes(this object obj)
        {
            int size = Marshal.SizeOf(obj);
            IntPtr ptr = Marshal.AllocHGlobal(size);
            // The final argument is false because the freshly allocated block holds no earlier
            // structure that would need freeing.
            Marshal.StructureToPtr(obj, ptr, false);
            byte[] result = new byte[size];
            Marshal.Copy(ptr, result, 0, size);
            Marshal.FreeHGlobal(ptr);

            return result;
        }

        public static byte[] ToBytes(this string input)
        {
            return Encoding.UTF8.GetBytes(input);
        }

        public static string ToUTF8String(this byte[] bytes)
        {
            return bytes is null
                ? string.Empty
                : Encoding.UTF8.GetString(bytes);
        }

        /// <summary>
        /// The text is read as decimal, so "200" gives 200, while text that is no number or is
        /// above 255 leaves the out value at 0, which is what gets returned.
        /// </summary>
        public static byte UTF8ToByte(this string input)
        {
            _ = byte.TryParse(input, out byte result);
            return result;
        }

        /// <summary>
        /// Only a single digit gets padded: 7 gives "07", while 123 stays "123".
        /// </summary>
        public static string ToStringWithZeros(this byte value)
        {
            return $"{(value < 10 ? "0" : string.Empty)}{value}";
        }

        /// <summary>
        /// Convert.ToByte reads decimal text and throws on text that is no number or is out of the
        /// byte range, unlike the zero-returning parsers here.
        /// </summary>
        public static byte AsciiStringToByte(this string value)
        {
            return System.Convert.ToByte(value);
        }

        /// <summary>
        /// Each even index starts a two-digit pair, so "0A1F" gives {0x0A, 0x1F}; with an odd
        /// length the last Substring runs past the end and throws, which is why HexToUtf8 pads
        /// first.
        /// </summary>
        public static byte[] HexToBytes(this string hexString)
        {
            return Enumerable.Range(0, hexString.Length)
                   .Where(x => x % 2 == 0)
                   .Select(x => System.Convert.ToByte(hexString.Substring(x, 2), 16))
                   .ToArray();
        }

        public static uint HexToUInt(this string value)
        {
            // HexNumber accepts no "0x" prefix, and a value too large for uint fails the parse, so
            // "1FFFFFFFF" returns 0 just like "0" or "zz".
            if(!uint.TryParse(
                        value,
                        System.Globalization.NumberStyles.HexNumber,
                        System.Globalization.CultureInfo.CurrentCulture,
                        out uint hexValue))
            {
                return 0;
            }

            return hexValue;
        }

        public static ushort HexToUShort(this string value)
        {
            if(!ushort.TryParse(
                        value,
                        System.Globalization.NumberStyles.HexNumber,
                        System.Globalization.CultureInfo.CurrentCulture,
                        out ushort hexValue))
            {
                return 0;
            }

            return hexValue;
        }

        public static byte HexToByte(this string value)
        {
            if(!byte.TryParse(
                        value,
                        System.Globalization.NumberStyles.HexNumber,
                        System.Globalization.CultureInfo.CurrentCulture,
                        out byte hexValue))
            {
                return 0;
            }

            return hexValue;
        }

        /// <summary>
        /// omit0x skips the first two characters as a prefix, and endIndex counts only whole pairs,
        /// so an odd last character is dropped; "0x1A2B" with omit0x gives pairs 1 and 2, {0x1A,
        /// 0x2B}. A pair that is not hex becomes 0.
        /// </summary>
        public static byte[] HexToByteArray(this string value, bool omit0x = false)
        {
            int startIndex = omit0x ? 1 : 0;
            int endIndex = value.Length / 2;
            byte[] resultByteArray = new byte[endIndex - startIndex];
            int j = 0;
            for(int i = startIndex; i < endIndex; i++)
            {
                resultByteArray[j] = value.Substring(i * 2, 2).HexToByte();
                j++;
            }

            return resultByteArray;
        }

        public static string ToHexString(this byte value)
        {
            return value.ToString("X2");
        }

        public static string ToHexString(this ushort value)
        {
            return value.ToString("X4");
        }

        public static string ToHexString(this long value)
        {
            return value.ToString("X16");
        }

        /// <summary>
        /// A padDigits of zero or less leaves the format as plain "X" with no minimum width: 255
        /// gives "FF", while the default gives "000000FF".
        /// </summary>
        public static string ToHexString(this uint value, int padDigits = 8)
        {
            return value.ToString("X" + (padDigits > 0 ? padDigits.ToString() : ""));
        }

        public static string ToHexString(this int value, int padDigits = 8)
        {
            // A negative int prints its two's-complement bits, so -1 gives "FFFFFFFF".
            return value.ToString("X" + (padDigits > 0 ? padDigits.ToString() : ""));
        }

        /// <summary>
        /// A port as it is stored: empty text stays empty, a number loses its leading zeros
        /// ("0080" gives "80"), and text that is no number is kept as entered.
        /// </summary>
        public static string NormalizePort(this string port)
        {
            return string.IsNullOrEmpty(port) ? "" : long.TryParse(port, out long number) ? number.ToString() : port;
        }

        /// <summary>
        /// An arrayPart below zero means "to the end of the array"; a null or empty array, or a
        /// range running past the end, yields "" rather than throwing. For {1,2,3} with startIndex
        /// 1, arrayPart becomes 2 and the result is "0203".
        /// </summary>
        public static string ToHexString(this byte[] data, int startIndex = 0, int arrayPart = -1)
        {
            string valueInHex = "";

            if (arrayPart < 0)
            {
                arrayPart = (data?.Length ?? 0) - startIndex;
            }
            if ((data != null) && (data.Length > 0) && (startIndex + arrayPart <= data.Length))
            {
                for (int i = startIndex; i < startIndex + arrayPart; i++)
                {
                    valueInHex += data[i].ToHexString();
                }
            }
            return valueInHex;
        }

        /// <summary>
        /// The first value sets bit 0, the next bit 1, and so on, so {true, false, true} gives 5.
        /// From the ninth value onward m exceeds 255, and the byte cast turns it into 0, so those
        /// values are dropped.
        /// </summary>
        public static byte ToByte(this ICollection<bool> values)
        {
            byte returned = 0;
            int m = 1;
            foreach (bool b in values)
            {
                returned += (byte)(b ? m : 0);
                m <<= 1;
            }

            return returned;
        }

        public static uint ToUInt(this string str)
        {
            return !uint.TryParse(str, out uint result) ? 0 : result;
        }

        /// <summary>
        /// The division is done in double and the cast truncates toward zero: 1999 gives 1 and
        /// -1500 gives -1.
        /// </summary>
        public static long MilisecondsToSeconds(this long miliseconds)
        {
            return (long) (miliseconds / 1000.0);
        }

        public static uint MilisecondsToSeconds(this uint miliseconds)
        {
            return (uint) (miliseconds / 1000.0);
        }

        public static long TenMilisecondsToSeconds(this long tenMiliseconds)
        {
            return (long)(tenMiliseconds / 100.0);
        }

        public static double TenMilisecondsToSeconds(this uint tenMiliseconds)
        {
            return tenMiliseconds / 100.0;
        }

        /// <summary>
        /// One minute is 6000 ten-millisecond ticks, so 9000 gives 1.
        /// </summary>
        public static long TenMilisecondsToMinutes(this long value)
        {
            return (long)(value / 6000.0);
        }

        public static double TenMilisecondsToMinutes(this uint value)
        {
            return value / 6000.0;
        }

        public static uint TenMilisecondsToMinutes(this double value)
        {
            return (uint) (value / 6000.0);
        }

        /// <summary>
        /// One hour is 360000 ten-millisecond ticks.
        /// </summary>
        public static long TenMilisecondsToHours(this long value)
        {
            return (long)(value / 360000.0);
        }

        public static double TenMilisecondsToHours(this uint value)
        {
            return value / 360000.0;
        }

        public static uint TenMilisecondsToHours(this double value)
        {
            return (uint)(value / 360000.0);
        }

        public static long SecondsToMiliseconds(this long seconds)
        {
            return (long)(seconds * 1000.0);
        }

        public static long SecondsToTenMiliseconds(this long seconds)
        {
            return (long)(seconds * 100.0);
        }

        public static uint SecondsToTenMiliseconds(this uint seconds)
        {
            return (uint)(seconds * 100.0);
        }

        public static long SecondsToTenMiliseconds(this double seconds)
        {
            return (long) (seconds * 100.0);
        }

        public static uint TenMilisecondsToMiliseconds(this uint tenMiliseconds)
        {
            return (uint)(tenMiliseconds * 10.0);
        }

        public static long TenMilisecondsToMiliseconds(this long tenMiliseconds)
        {
            return (long) (tenMiliseconds * 10.0);
        }

        public static uint MilisecondsToTenMiliseconds(this uint miliseconds)
        {
            return (uint)(miliseconds / 10.0);
        }

        public static long MilisecondsToTenMiliseconds(this long miliseconds)
        {
            return (long) (miliseconds / 10.0);
        }

        public static long MilisecondsToTenMiliseconds(this double miliseconds)
        {
            return (long) (miliseconds / 10.0);
        }

        public static long MinutesToTenMiliseconds(this long value)
        {
            // 2.5 minutes gives 2.5 × 6000 = 15000 ticks.
            return (long) (value * 60d * 100d);
        }

        public static uint MinutesToTenMiliseconds(this uint value)
        {
            return (uint) (value * 60d * 100d);
        }

        public static long MinutesToTenMiliseconds(this double value)
        {
            return (long) (value * 60d * 100d);
        }

        public static long HoursToTenMiliseconds(this long value)
        {
            return (long) (value * 60d * 60d * 100d);
        }

        public static uint HoursToTenMiliseconds(this uint value)
        {
            return (uint) (value * 60d * 60d * 100d);
        }

        public static long HoursToTenMiliseconds(this double value)
        {
            return (long) (value * 60d * 60d * 100d);
        }

        public static int GetFirstOccurance(this byte[] byteArray, byte byteToFind)
        {
            return System.Array.IndexOf(byteArray, byteToFind);
        }

        /// <summary>
        /// The value is split into a group of eight, value / 8, which goes into the high hex digit
        /// counting from A, and a position, value % 8, which goes into the low digit counting from
        /// 1. So 0 gives "A1", 7 gives "A8", and 10 gives 161 + 16 + 2 = 0xB3, "B3".
        /// </summary>
        public static string ToA1A8Standard(this short value)
        {
            const int offset = 161; // 'A1' == 161, 'A8' == 168 (A8 = A1 + 7 where 7 is index of the last sensor).
            int moduleBit = value % 8;
            int moduleDec = value / 8;

            return ((short)(offset + (moduleDec << 4) + moduleBit)).ToString("X2");
        }

        public static string ToA1A8Standard(this byte value)
        {
            return ToA1A8Standard((short) value);
        }

        /// <summary>
        /// Mirrors the bit order, moving bit 0 to bit 7 and so on: 0x01 gives 0x80, and 0x0A gives
        /// 0x50.
        /// </summary>
        public static byte Reverse(this byte value)
        {
            return (byte) ((value & 1) << 7 | (value & 2) << 5 | (value & 4) << 3 | (value & 8) << 1 | (value & 0x10) >> 1 | (value & 0x20) >> 3 | (value & 0x40) >> 5 | (value & 0x80) >> 7);
        }

        public static byte[] ReverseEveryByte(this byte[] values)
        {
            byte[] reverseEveryByte = new byte[values.Length];
            for (int i = 0; i < values.Length; ++i)
            {
                reverseEveryByte[i] = values[i].Reverse();
            }

            return reverseEveryByte;
        }

        /// <summary>
        /// The raw UTF-16 code units are copied in memory order, two bytes per char, so on
        /// little-endian hardware "A" gives {0x41, 0x00}; this differs from ToBytes(string), which
        /// encodes UTF-8.
        /// </summary>
        public static byte[] GetBytes(this string str)
        {
            byte[] bytes = new byte[str.Length * sizeof(char)];
            System.Buffer.BlockCopy(str.ToCharArray(), 0, bytes, 0, bytes.Length);
            return bytes;
        }

        public static string GetString(this byte[] bytes)
        {
            // An odd final byte is not copied, as it has no whole char to land in.
            char[] chars = new char[bytes.Length / sizeof(char)];
            System.Buffer.BlockCopy(bytes, 0, chars, 0, chars.Length * sizeof(char));
            return new string(chars);
        }

        public static string ToRelativeDate(this DateTime input)
        {
            return ToRelativeDate(input, DateTime.Now);
        }

        public static string ToRelativeDate(this DateTime input, DateTime baseTime)
        {
            TimeSpan timeSpan = baseTime - input;

            // The suffix is chosen before the sign is dropped: an input earlier than baseTime
            // gives a positive span and Ago, while a later or equal input gives FromNow.
            var suffix = timeSpan.TotalMinutes > 0 ? Resource.Ago : Resource.FromNow;

            // The sign is dropped so that past and future spans use the same positive thresholds
            // in the table.
            timeSpan = new TimeSpan(Math.Abs(timeSpan.Ticks));

            // With an input 100 minutes before baseTime, the first key above 100 is 1320, and F0
            // rounds 1.67 hours to "2", so the phrase reads About, 2, hours, ago from the
            // resources.
            return Resource.About + " " +
                RelativeDateOffsets.First(n => timeSpan.TotalMinutes < n.Key).Value(timeSpan) +
                " " + suffix;
        }

        /// <summary>
        /// maxSize limits the decoded characters. The padding turns "ABC" into "ABC0" so that
        /// HexToBytes gets whole pairs, and byte sequences that are not valid UTF-8 decode to
        /// U+FFFD.
        /// </summary>
        public static string HexToUtf8(string hexString, int maxSize)
        {
            // error prevention (from the label writing error)
            if (hexString.Length % 2 != 0)
            {
                hexString += "0";
            }

            byte[] dataBytes = hexString.HexToBytes();

            string result = System.Text.Encoding.UTF8.GetString(dataBytes);

            if (result.Length > maxSize)
            {
                result = result.Substring(0, maxSize);
            }

            return result;
        }

        /// <summary>
        /// Here maxSize counts hex digits, two per byte, so the cut can split a multibyte
        /// character: "é" encodes to "C3A9", and a maxSize of 2 leaves "C3".
        /// </summary>
        public static string Utf8ToHex(string utf8String, int maxSize)
        {
            byte[] dataBytes = Encoding.UTF8.GetBytes(utf8String);
            var result = dataBytes.ToHexString();

            if (result.Length > maxSize)
            {
                result = result.Substring(0, maxSize);
            }

            return result;
        }
        
        /// <summary>
        /// This is true only if the padded hex survives decoding and re-encoding unchanged,
        /// ignoring case. Invalid UTF-8 comes back as EFBFBD, and because maxSize counts characters
        /// on the way in but hex digits on the way out, "41424344" with maxSize 4 comes back as
        /// "4142" and fails.
        /// </summary>
        public static bool IsCorrectHexUtf8String(string hexString, int maxSize)
        {
            // error prevention (from the label writing error)
            if (hexString.Length % 2 != 0)
            {
                hexString += "0";
            }
            
             return string.Equals(Utf8ToHex(HexToUtf8(hexString,maxSize), maxSize), hexString, StringComparison.OrdinalIgnoreCase);
        }

        public static Boolean Test()
        {
            var input = "\u00014";  
            new string((from c in input select (c < ' ') ? '\u25A1' : c).ToArray());
            input.Replace("\\", "\u25A1\\");

            return true;
        }

        /// <summary>
        /// Swaps the two bytes: 0x1234 gives 0x3412.
        /// </summary>
        public static ushort Reverse(this ushort input)
        {
            return (ushort) (((input & 0x00ff) << 8) + (input >> 8));
        }
    }
}
