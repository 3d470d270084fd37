/*
 * Bundles the logger, progress actions, command builder, device attributes and a set of
 * replaceable delegates that the step classes call to queue commands, send a blocking command,
 * pump responses and signal termination. Each delegate starts as a no-op, or returns false, until
 * the owner assigns a real one.
 */
using System;
using NLog;

namespace GaltaLio.Services.OsmCommandClient
{
    public class OsmCommandClientOperationInterface
    {
        public Logger Log;

        public OsmClientActions Actions;

        public OsmRemoteCommandBuilder CommandBuilder;

        public DeviceAttributesSet DeviceAttributes;

        public Action ClearCommandAnswerWaitingPool = () => { };

        public Func<bool> WaitForAllProcessed = () => { return false; };

        public Action<OsmPacket, OsmResponseActions> SendCommandAsync = (osmPacket, osmResponseActions) => { };

        /// <summary>
        /// The bool is the throwException flag; every step shown passes false and handles failures
        /// in its callbacks.
        /// </summary>
        public Func<OsmPacket, OsmResponseActions, bool, bool> SendCommandBlocking = 
        (osmPacket, osmResponseActions, throwException) => { return false; };

        public Action ProcessResponses = () => { };

        public Action SetTerminate = () => { };

        public Func<bool> IsTerminated = () => { return false; };

        public OsmCommandClientOperationInterface()
        {
            Log = LogManager.GetCurrentClassLogger();
        }
    }
}
