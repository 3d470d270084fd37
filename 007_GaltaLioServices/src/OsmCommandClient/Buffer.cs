/*
 * Wraps a byte array that NetConnectionEmi locks, appends to and drains.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    public class Buffer
    {
        public byte[] Content { get; set; }
    }
}
