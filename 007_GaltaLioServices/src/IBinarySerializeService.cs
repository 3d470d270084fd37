using GaltaLio.Domain;

namespace GaltaLio.Services
{
    /// <summary>
    /// Byte-order-aware binary conversion for ISerializable types.
    /// </summary>
    public interface IBinarySerializeService
    {
        T Deserialize<T>(byte[] data, bool isLittleEndian = true, params object[] paramList) where T : ISerializable;

        /// <summary>
        /// stringWithZero defaults to writing strings with a terminating zero.
        /// </summary>
        byte[] Serialize(ISerializable obj, bool isLittleEndian = true, bool stringWithZero = true);
    }
}
