/*
 * Puts the CFB cipher behind a passphrase. Assigning a non-empty Key derives a 16-byte key from
 * the first 16 bytes of the passphrase's SHA-1 hash and creates a new CFB instance with zeroed
 * registers; Encrypt and Decrypt then run data through that instance. While no key is set, or
 * after an empty one, both methods return the data unchanged.
 */
using System;
using System.Security.Cryptography;
using System.Text;

namespace GaltaLio.Cryptography
{
    public class TEA
    {
        /// <summary>
        /// Starts as 16 zero bytes and is replaced only when a non-empty Key is assigned.
        /// </summary>
        private byte[] key;
        /// <summary>
        /// Created anew on each non-empty Key assignment, so setting Key restarts both feedback
        /// registers.
        /// </summary>
        private BlockCipher.CFB encryptor;

        public bool Enabled
        {
            get;
            private set;
        }
        public string Key
        {
            get
            {
                // Returns the derived key as uppercase hex, not the passphrase, so assigning this
                // text back hashes it again into a different key.
                return ByteArrayToString(key);
            }
            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    key = CreateKey(value);

                    Enabled = true;
                    encryptor = new BlockCipher.CFB();
                }
                else
                {
                    // Only Enabled changes; the previous key bytes and encryptor stay in place.
                    Enabled = false;
                }
            }
        }

        public TEA()
        {
            key = new byte[16];
            Enabled = false;
        }

        public byte[] Encrypt(byte[] data)
        {
            if (!Enabled)
            {
                // Returns the same array instance, not a copy.
                return data;
            }
            else
            {
                return encryptor.Encrypt(data, key);
            }
        }

        public byte[] Decrypt(byte[] data)
        {
            if (!Enabled)
            {
                return data;
            }
            else
            {
                return encryptor.Decrypt(data, key);
            }
        }

        private static string Get16BytesSha1Hash(string str)
        {
            SHA1CryptoServiceProvider sha1 = new SHA1CryptoServiceProvider();
            // Keeps 16 of the 20 hash bytes as lowercase hex without dashes, which makes 32
            // characters.
            return BitConverter.ToString(sha1.ComputeHash(Encoding.UTF8.GetBytes(str.ToCharArray())), 0, 16).ToLower().Replace("-", "");
        }

        private static string ByteArrayToString(byte[] byteArray)
        {
            return BitConverter.ToString(byteArray).Replace("-", "");
        }

        /// <summary>
        /// Parses the hex text in pairs: "0aff" gives {0x0A, 0xFF}.
        /// </summary>
        private static byte[] StringToByteArray(string hex)
        {
            int NumberChars = hex.Length;
            byte[] bytes = new byte[NumberChars / 2];
            for (int i = 0; i < NumberChars; i += 2)
                bytes[i / 2] = Convert.ToByte(hex.Substring(i, 2), 16);

            return bytes;
        }

        public static byte[] CreateKey(string data)
        {
            return StringToByteArray(Get16BytesSha1Hash(data));
        }
    }
}
