/*
 * Per-response record: whether its action has run, the command result (starting at None), and the
 * received message.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    public class OsmResponseStatus
    {
        public bool actionDone;

        public OsmALCommandResult result;

        public OsmMessage msg;

        public OsmResponseStatus()
        {
            actionDone = false;
            result = OsmALCommandResult.None;
            msg = null;
        }
    }
}
