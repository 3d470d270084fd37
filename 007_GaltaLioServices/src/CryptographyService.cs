/*
 * Provides reversible byte transforms and AES-CBC encryption for device data. Memory maps are
 * masked by XOR with a 64-byte chain and a byte folded from the serial number, so encoding and
 * decoding are the same operation. User data uses a chained XOR in which each encoded byte depends
 * on the previous encoded byte and the first depends on the last plain byte, so decoding must walk
 * backward. The AES methods use fixed static keys and IVs in 256-bit and 128-bit pairs, and the
 * string overloads wrap the 256-bit pair with UTF-8 and Base64.
 */
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Collections.Generic;

namespace GaltaLio.Services
{
    public class CryptographyService : ICryptographyService
    {
        private static readonly byte[] _aes256KeyBytes = new byte[32];
       
        private static readonly byte[] _aes256IVBytes = { 64, 49, 66, 50, 99, 51, 68, 52, 101, 53, 70, 54, 103, 55, 72, 56 };

        private static readonly byte[] _aes128KeyBytes = new byte[16];

        private static readonly byte[] _aes128IVBytes = { 40, 217, 46, 103, 242, 189, 45, 70, 198, 50, 76, 229, 242, 33, 13, 167 };

        /// <summary>
        /// Indexed modulo its length of 64, so positions past the end wrap to the start.
        /// </summary>
        private readonly byte[] _randomChain = new byte[64];

        public byte[] DecodeMemoryMap(byte[] memoryMap, uint serialNumber, int randomChainStartIndex = 0)
        {
            if (memoryMap == null)
                return null;

            var result = new byte[memoryMap.Length];
            // Folds the four serial bytes into one by XOR; the byte cast keeps the low 8 bits of
            // each shift. Example: 0x12345678 gives 0x12^0x34^0x56^0x78 = 0x08.
            var serialPart = (byte)((serialNumber >> 24) ^ (serialNumber >> 16) ^ (serialNumber >> 8) ^ serialNumber);
            for (int i = 0; i < memoryMap.Length; i++)
            {
                // With start index 60 and i = 5, chain position 65 % 64 = 1 is used. XOR is its
                // own inverse, which is why EncodeMemoryMap simply calls this method.
                result[i] = (byte)(memoryMap[i] ^ _randomChain[(randomChainStartIndex + i) % _randomChain.Length] ^ serialPart);
            }
            return result;
        }

        public byte[] EncodeMemoryMap(byte[] memoryMap, uint serialNumber, int randomChainStartIndex = 0)
        {
            return DecodeMemoryMap(memoryMap, serialNumber, randomChainStartIndex);
        }

        public byte[] DecodeUsers(byte[] encodedUsersData, byte[] additionalData)
        {
            var result = new List<byte>();
            // Walks from the last byte down, computing plain[i] = enc[i] ^ enc[i-1] ^
            // additionalData[i % n] to undo EncodeUsers' link to the previous encoded byte.
            for (int i = encodedUsersData.Length - 1; i >= 0; i--)
            {
                byte nextByte;
                if (i == 0)
                {
                    // Byte 0 was chained to the last plain byte, which sits in result[0] because
                    // it was recovered first.
                    nextByte = result[0];
                }
                else
                {
                    nextByte = encodedUsersData[i - 1];
                }

                result.Add((byte)(encodedUsersData[i] ^ nextByte ^ additionalData[i % additionalData.Length]));
            }
            // Bytes were collected last-first, so reversing restores the original order.
            result.Reverse();
            return result.ToArray();
        }

        public byte[] EncodeUsers(byte[] decodedUsersData, byte[] additionalData)
        {
            var list = new List<byte>();
            for (int i = 0; i < decodedUsersData.Length; i++)
            {
                byte nextByte;
                if (i == 0)
                {
                    // Byte 0 links to the last plain byte, closing the chain into a ring; every
                    // later byte links to the previous encoded byte.
                    nextByte = decodedUsersData[decodedUsersData.Length - 1];
                }
                else
                {
                    nextByte = list[list.Count - 1];
                }

                // Example with additionalData {0}: plain {1,2,3} gives 1^3=2, then 2^2=0, then
                // 3^0=3, so the output is {2,0,3}, which DecodeUsers turns back into {1,2,3}.
                list.Add((byte)(decodedUsersData[i] ^ nextByte ^ additionalData[i % additionalData.Length]));
            }
            return list.ToArray();
        }

        public byte[] AES256Decode(byte[] data)
        {
            var rm = new RijndaelManaged
            {
                Padding = PaddingMode.PKCS7,
                Mode = CipherMode.CBC
            };

            var decryptor = rm.CreateDecryptor(_aes256KeyBytes, _aes256IVBytes);
            // Plaintext is never longer than the ciphertext, so a buffer of data.Length holds it.
            // The loop reads until the stream ends, and the resize trims the space that padding
            // occupied.
            byte[] decodedData = new byte[data.Length];
            using (var msDecrypt = new MemoryStream(data))
            {
                using (var csDecrypt = new CryptoStream(msDecrypt, decryptor, CryptoStreamMode.Read))
                {
                    int read, total = 0;
                    while ((read = csDecrypt.Read(decodedData, total, decodedData.Length - total)) > 0)
                    {
                        total += read;
                    }
                    Array.Resize(ref decodedData, total);
                }
            }

            return decodedData;
        }

        public byte[] AES256Encode(byte[] data)
        {
            // Returns an empty array where encrypting empty input would otherwise produce one full
            // padding block.
            if (data == null || data.Length == 0)
            {
                return new byte[0];
            }

            var rm = new RijndaelManaged
            {
                Mode = CipherMode.CBC
            };

            var encryptor = rm.CreateEncryptor(_aes256KeyBytes, _aes256IVBytes);
            byte[] encodedData;
            using (var msEncrypt = new MemoryStream())
            {
                using (var csEncrypt = new CryptoStream(msEncrypt, encryptor, CryptoStreamMode.Write))
                {
                    csEncrypt.Write(data, 0, data.Length);
                    // FlushFinalBlock writes the padded last block before the bytes are taken from
                    // the memory stream.
                    csEncrypt.FlushFinalBlock();
                }
                encodedData = msEncrypt.ToArray();
            }

            return encodedData;
        }

        public byte[] AES128Decode(byte[] encodedData)
        {
            byte[] decodedResult;
            var msDecrypt = new MemoryStream();
            using (RijndaelManaged rmCrypto = new RijndaelManaged())
            {
                rmCrypto.Key = _aes128KeyBytes;
                rmCrypto.IV = _aes128IVBytes;
                rmCrypto.Mode = CipherMode.CBC;
                // Decrypting in write mode pushes the ciphertext through and collects the
                // plaintext in msDecrypt; FlushFinalBlock completes the last block and removes the
                // padding.
                using (var csDecrypt = new CryptoStream(msDecrypt, rmCrypto.CreateDecryptor(), CryptoStreamMode.Write))
                {
                    csDecrypt.Write(encodedData, 0, encodedData.Length);
                    csDecrypt.FlushFinalBlock();
                }
                decodedResult = msDecrypt.ToArray();
            }

            return decodedResult;
        }

        public byte[] AES128Encode(byte[] decodedData)
        {
            byte[] encodedResult;
            var msEncrypt = new MemoryStream();
            using (RijndaelManaged rmCrypto = new RijndaelManaged())
            {
                rmCrypto.Key = _aes128KeyBytes;
                rmCrypto.IV = _aes128IVBytes;
                rmCrypto.Mode = CipherMode.CBC;
                // Same pattern as AES128Decode, but with the encryptor, so the output grows to
                // whole 16-byte blocks.
                using (var csEncrypt = new CryptoStream(msEncrypt, rmCrypto.CreateEncryptor(), CryptoStreamMode.Write))
                {
                    csEncrypt.Write(decodedData, 0, decodedData.Length);
                    csEncrypt.FlushFinalBlock();
                }
                encodedResult = msEncrypt.ToArray();
            }

            return encodedResult;
        }

        public string AES256Encode(string text)
        {
            var data = Encoding.UTF8.GetBytes(text);
            var encrypted = AES256Encode(data);
            // Base64 turns the ciphertext into storable text; AES256Decode(string) reverses both
            // the Base64 and the UTF-8 steps.
            return Convert.ToBase64String(encrypted);
        }

        public string AES256Decode(string encrypted)
        {
            var data = Convert.FromBase64String(encrypted);
            var decrypted = AES256Decode(data);
            return Encoding.UTF8.GetString(decrypted);
        }
    }
}
