/*
 * None is set explicitly to -1 so that Read and Write keep the values 0 and 1.
 */
namespace GaltaLio.Services.OsmCommandClient {
    public enum ReadWriteOperation {
        None = -1,
        Read = 0,
        Write = 1
    }
}
