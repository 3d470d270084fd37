/*
 * A fixed-size UTF-8 string Param of Length bytes, with room kept for a terminating 0. Value cuts
 * at the first '\0' and limits the text to Length - 1 bytes through ShortenStringToByteSize.
 * Deserialize always consumes Length bytes, and Serialize writes the text, a 0 and filler up to
 * Length.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Collections.Generic;
using GaltaLio.Utils;

namespace GaltaLio.Domain.MemoryMap.Params
{
    public class StrParamBase : Param, IEquatable<StrParamBase>
    {
        public string Value
        {
            get
            {
                string temp = (ObjectValue == null) ? string.Empty : ObjectValue.ToString();
                int index = temp.IndexOf('\0');
                return Functions.ShortenStringToByteSize(temp.Substring(0, index < 0 ? temp.Length : index), Length - 1); //last byte is for '\0'
            }
            set
            {
                ObjectValue = Functions.ShortenStringToByteSize(value, Length - 1); //last byte is for '\0'
            }
        }

        public StrParamBase() : base()
        {
        }

        public StrParamBase(int index) : base(index)
        {
            Value = string.Empty;
        }

        public override void Deserialize(BinaryReader reader)
        {
            byte[] bufferToConvert = reader.ReadBytes(Length); //it will always read static length
            string temp = Encoding.UTF8.GetString(bufferToConvert);
            int length = temp.IndexOf('\0');
            temp = temp.Substring(0, length < 0 ? temp.Length : length);
            // Drops one character at a time until the UTF-8 size is below Length. Example: with
            // Length 8, the 8 bytes "ABCDEFGH" with no 0 become "ABCDEFG".
            while (Encoding.UTF8.GetByteCount(temp) >= Length)
                temp = temp.Substring(0, temp.Length - 1);
            Value = temp;
        }

        /// <summary>
        /// Value, then 0, then MemoryEmptyValue padding up to Length.
        /// </summary>
        public override void Serialize(BinaryWriter writer)
        {
            List<byte> data = (new List<byte>(Encoding.UTF8.GetBytes(Value)) { 0x0 });

            // Math.Max keeps the filler count at zero when the encoded text plus its 0 already
            // reaches Length.
            data.AddRange(Enumerable.Repeat(MemoryMap.MemoryEmptyValue, Math.Max(0, Length - data.Count)));
            writer.Write(data.ToArray());
        }

        public override string ToString() => Value;
        public override bool Equals(object obj) => Equals(obj as StrParamBase);

        public bool Equals(StrParamBase other) => base.Equals(other) && Value == other.Value;

        public override int GetHashCode() => base.GetHashCode();
    }
}
