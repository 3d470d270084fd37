/*
 * Holds one event payload as an integer, a text string, a raw byte array, or a byte array read as
 * a zero-terminated UTF-8 string. The type field tells which storage is in use. Setters and
 * constructors switch the type, and readers check it, returning "" or 0 when it does not match.
 */
using System;
using System.Text;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor
{
    public class MixedValue
    {
        /// <summary>
        /// Assigning a property changes this tag, but the storage of the previous kind is kept
        /// rather than cleared.
        /// </summary>
        public EventDataType type;
        int valueInteger;
        private string valueString = "";
        readonly bool stringZeroTerminated;
        private byte[] valueByteArray;
        
        public MixedValue()
        {
            valueInteger = 0;
            valueString = "";
            valueByteArray = null;
        }
        
        public int VInteger
        {
            get { return valueInteger; }
            set { type = EventDataType.Integer; valueInteger = value; }
        }

        /// <summary>
        /// Set only by the string constructor; VString does not read it.
        /// </summary>
        public bool StringZeroTerminated => stringZeroTerminated;
        
        public byte[] VByteArray
        {
            get { return valueByteArray; }
            // Stores the given array itself, unlike the constructors, which copy it.
            set { type = EventDataType.ByteArray; valueByteArray = value; }
        }

        public string VString
        {
            get
            {
                switch (type)
                {
                    case EventDataType.String:
                        return valueString;
                    case EventDataType.BinaryString:
                        // Decodes the bytes up to the first zero, so {0x41,0x42,0x00,0x43} gives
                        // "AB".
                        return GetString(valueByteArray);
                    default:
                        return "";
                }
            }

            set { type = EventDataType.String; valueString = value; }
        }
                
        public MixedValue(int init)
        {
            type = EventDataType.Integer;
            valueInteger = init;
        }

        public MixedValue(string init, bool zeroTerminated)
        {
            type = EventDataType.String;
            valueString = init;
            stringZeroTerminated = zeroTerminated;
        }

        public MixedValue(byte[] fromArray) : this(fromArray, 0, fromArray.Length)
        {
        }

        public MixedValue(byte[] fromArray, int offset, int length )
        {
            type = EventDataType.ByteArray;
            valueByteArray = new byte[length];
            Array.Copy(fromArray, offset, valueByteArray, 0, length);
        }

        public MixedValue(sbyte[] fromArray) : this(fromArray, 0, fromArray.Length)
        {
        }

        /// <summary>
        /// Each sbyte is reinterpreted as its unsigned byte, so -1 becomes 255.
        /// </summary>
        public MixedValue(sbyte[] fromArray, int offset, int length)
        {
            type = EventDataType.ByteArray;
            valueByteArray = new byte[length];

            for (int i = 0; i < length; ++i)
            {
                var value = (byte) fromArray[offset + i];
                valueByteArray[i] = value;
            }
        }

        /// <summary>
        /// The flag's value is not read; this constructor always makes a BinaryString copy of the
        /// whole array.
        /// </summary>
        public MixedValue(byte[] fromArray, bool isBinaryString)
        {
            type = EventDataType.BinaryString;
            valueByteArray = new byte[fromArray.Length];
            Array.Copy(fromArray, 0, valueByteArray, 0, fromArray.Length);
        }

        /// <summary>
        /// Integer and String values never count as empty, even a string of "". The byte kinds are
        /// empty when the array is null or has no items.
        /// </summary>
        public bool Empty()
        {
            return type == EventDataType.None
                   || ((type == EventDataType.ByteArray || type == EventDataType.BinaryString)
                       && (valueByteArray == null || valueByteArray.Length == 0));
        }

        public byte GetArrayItem(int index)
        {
            // Only a ByteArray value is indexed. A BinaryString value, a null array, or an index
            // outside 0..Length-1 gives 0.
            if (type != EventDataType.ByteArray || valueByteArray == null || valueByteArray.Length <= index || index < 0)
                return 0;

            return valueByteArray[index];
        }

        private string GetString(byte[] input)
        {
            int i;
            for (i = 0; i < input.Length; i++)
                if (input[i] == 0)
                    break;

            string resultString;
            try
            {
                resultString = Encoding.UTF8.GetString(input, 0, i);
            }
            catch
            {
                // If decoding throws, the same bytes are shown as hex without dashes, so
                // {0x0A,0xFF} becomes "0AFF".
                resultString = BitConverter.ToString(input, 0, i).Replace("-","");
            }
            
            return resultString;
        }
    }
}
