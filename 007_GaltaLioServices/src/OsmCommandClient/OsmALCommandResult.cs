/*
 * Result codes for a command. None is the zero value, so an unset field or default instance reads
 * as None.
 */
namespace GaltaLio.Services.OsmCommandClient {
    public enum OsmALCommandResult {
        None, 
        CommandError,
        Send,
        NotSend,
        NotSendMsgTooLong,
        SendNoAck,
        QueueFull
    }
}
