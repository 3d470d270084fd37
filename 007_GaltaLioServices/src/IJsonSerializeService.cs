namespace GaltaLio.Services
{
    /// <summary>
    /// The JSON form of ISerializeService: text with the type names that TypeNameHandling.Auto writes.
    /// </summary>
    public interface IJsonSerializeService : ISerializeService
    {
    }
}
