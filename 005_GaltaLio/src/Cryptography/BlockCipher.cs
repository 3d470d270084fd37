/*
 * Implements a 64-bit block cipher with a 128-bit key and wraps it in a byte-wise cipher feedback
 * mode. ECB.Encrypt turns one 8-byte block into ciphertext through 32 rounds of TEA mixing, and
 * only that forward direction exists, because CFB uses it for both encrypting and decrypting. CFB
 * keeps two 8-byte shift registers, one for each direction. Both start zeroed and carry over
 * between calls, so one instance continues its stream across several calls, and the decrypting
 * side must replay the same key and byte sequence.
 */
using System;

namespace GaltaLio.Cryptography
{
    public static class BlockCipher
    {
        public static class ECB
        {
            /// <summary>
            /// Encrypt reads this many key bytes as four little-endian 32-bit words.
            /// </summary>
            public const uint KeyLength = 16;
            public const uint BlockSize = 8;

            /// <summary>
            /// Packs the four bytes at offset into one word, lowest byte first: {0x01, 0x02, 0x03,
            /// 0x04} gives 0x04030201.
            /// </summary>
            private static uint GetUIntLittleEndian(byte[] bytes, uint offset)
            {
                return ((uint)0)
                    | bytes[offset]
                    | (uint)(bytes[offset + 1] << 8)
                    | (uint)(bytes[offset + 2] << 16)
                    | (uint)(bytes[offset + 3] << 24);
            }

            /// <summary>
            /// Inverse of GetUIntLittleEndian: it writes the word's low byte at offset and its high
            /// byte at offset + 3.
            /// </summary>
            private static void SetUIntLittleEndian(byte[] bytes, uint offset, uint value)
            {
                bytes[offset] = (byte)((value) & 0xFF);
                bytes[offset + 1] = (byte)((value >> 8) & 0xFF);
                bytes[offset + 2] = (byte)((value >> 16) & 0xFF);
                bytes[offset + 3] = (byte)((value >> 24) & 0xFF);
            }

            /// <summary>
            /// Encrypts the first 8 bytes of input. The result has the same length as input, with
            /// bytes 0 to 7 filled and any later bytes left zero.
            /// </summary>
            public static byte[] Encrypt(byte[] input, byte[] key)
            {
                uint[] k = new uint[4];
                k[0] = GetUIntLittleEndian(key, 0 );
                k[1] = GetUIntLittleEndian(key, 4);
                k[2] = GetUIntLittleEndian(key, 8);
                k[3] = GetUIntLittleEndian(key, 12);

                uint v0 = GetUIntLittleEndian(input, 0);
                uint v1 = GetUIntLittleEndian(input, 4);
                uint sum = 0;
                byte[] bytes = new byte[input.Length];

                // Each of the 32 rounds advances sum by the fixed constant and then updates both
                // halves, and v1's update already uses the new v0.
                for (uint i = 0; i < 32; i++)
                {
                    sum += 0x9E3779B9;
                    v0 += ((v1 << 4) + k[0]) ^ (v1 + sum) ^ ((v1 >> 5) + k[1]);
                    v1 += ((v0 << 4) + k[2]) ^ (v0 + sum) ^ ((v0 >> 5) + k[3]);
                }

                SetUIntLittleEndian(bytes, 0, v0);
                SetUIntLittleEndian(bytes, 4, v1);

                return bytes;
            }
        }

        public class CFB
        {
            /// <summary>
            /// Register for the encrypting direction; after each byte, its last byte holds the
            /// latest ciphertext byte produced.
            /// </summary>
            private readonly byte[] IV_Encryption;
            /// <summary>
            /// A separate register lets one instance encrypt and decrypt without the two streams
            /// disturbing each other.
            /// </summary>
            private readonly byte[] IV_Decryption;

            /// <summary>
            /// Both registers start as eight zero bytes, which act as the initialization vector.
            /// </summary>
            public CFB()
            {
                IV_Encryption = new byte[8];
                IV_Decryption = new byte[8];
            }

            /// <summary>
            /// Works one byte at a time. The register is block-encrypted, its first byte is XORed
            /// with the plaintext byte, and the resulting ciphertext byte is shifted into the
            /// register. After encrypting c0, c1 and c2 on a fresh instance, the register reads
            /// 0,0,0,0,0,c0,c1,c2.
            /// </summary>
            public byte[] Encrypt(byte[] input, byte[] key)
            {
                byte[] bytes = new byte[input.Length];

                for (uint i = 0; i < input.Length; i++)
                {
                    byte[] encryptedIV = ECB.Encrypt(IV_Encryption, key);
                    bytes[i] = (byte)(input[i] ^ encryptedIV[0]);

                    // shift left and copy current value to IV
                    Array.Copy(IV_Encryption, 1, IV_Encryption, 0, IV_Encryption.Length - 1);
                    // The register takes in ciphertext rather than plaintext, which lets Decrypt
                    // rebuild the same register from the bytes it receives.
                    IV_Encryption[IV_Encryption.Length - 1] = bytes[i];
                }

                return bytes;
            }

            /// <summary>
            /// Mirrors Encrypt: the same keystream byte is XORed out of the input, and the input
            /// byte, which is ciphertext here, is shifted into the register.
            /// </summary>
            public byte[] Decrypt(byte[] input, byte[] key)
            {
                byte[] bytes = new byte[input.Length];

                for (uint i = 0; i < input.Length; i++)
                {
                    // Saved first so the register takes the ciphertext byte, not the recovered
                    // plaintext.
                    byte currentTemp = input[i];
                    byte[] encryptedIV = ECB.Encrypt(IV_Decryption, key);
                    bytes[i] = (byte)(currentTemp ^ encryptedIV[0]);

                    // shift left and copy current value to IV
                    Array.Copy(IV_Decryption, 1, IV_Decryption, 0, IV_Decryption.Length - 1);
                    IV_Decryption[IV_Decryption.Length - 1] = currentTemp;
                }

                return bytes;
            }
        }
    }
}
