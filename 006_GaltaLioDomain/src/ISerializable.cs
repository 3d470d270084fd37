using System.IO;

namespace GaltaLio.Domain
{
    /// <summary>
    /// Binary layout of an object: written and read field by field in the same order.
    /// </summary>
    public interface ISerializable
    {
        void Serialize(BinaryWriter writer);
        void Deserialize(BinaryReader reader);
    }
}
