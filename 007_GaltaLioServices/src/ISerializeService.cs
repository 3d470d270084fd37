/*
 * Serializes without static types: Serialize returns object, and Deserialize<T> turns such an
 * object back into T.
 */
namespace GaltaLio.Services
{
    public interface ISerializeService
    {
        T Deserialize<T>(object serialized);
        object Serialize(object deserialized);
    }
}
