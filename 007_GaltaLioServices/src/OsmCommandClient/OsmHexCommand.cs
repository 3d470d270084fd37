/*
 * Value type holding a command byte, begin and end indices, and a byte payload. A default instance
 * has zeros and a null bytes array.
 */
namespace GaltaLio.Services.OsmCommandClient {
    public struct OsmHexCommand {
        public byte command;
        public uint iBegin, iEnd;
        public byte[] bytes;
    }
}
