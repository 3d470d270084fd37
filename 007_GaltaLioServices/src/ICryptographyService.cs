/*
 * Encodes and decodes memory maps, user data and general AES payloads, and each Encode method has
 * a matching Decode.
 */
using System.Security.Cryptography;

namespace GaltaLio.Services
{
    public interface ICryptographyService
    {
        /// <summary>
        /// Both memory map directions take the device serial number and an optional
        /// randomChainStartIndex that defaults to 0.
        /// </summary>
        byte[] DecodeMemoryMap(byte[] memoryMap, uint serialNumber, int randomChainStartIndex = 0);
        byte[] EncodeMemoryMap(byte[] memoryMap, uint serialNumber, int randomChainStartIndex = 0);
        byte[] DecodeUsers(byte[] encodedUsersData, byte[] additionalData);
        byte[] EncodeUsers(byte[] decodedUsersData, byte[] additionalData);
        byte[] AES128Decode(byte[] encodedData);
        byte[] AES128Encode(byte[] decodedData);
        byte[] AES256Decode(byte[] encodedData);
        byte[] AES256Encode(byte[] decodedData);
        /// <summary>
        /// The string overloads of AES256 sit beside the byte-array ones, and C# picks between them
        /// by argument type.
        /// </summary>
        string AES256Decode(string encodedData);
        string AES256Encode(string decodedData);
    }
}
