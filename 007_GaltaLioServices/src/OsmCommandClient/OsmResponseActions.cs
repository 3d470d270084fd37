/*
 * Holds what to do with the device's answers to one sent packet: caller data, success and error
 * callbacks, and the statuses collected so far. Answered and AllActionsDone are derived from the
 * Responses list.
 */
using System;
using System.Collections.Generic;

namespace GaltaLio.Services.OsmCommandClient
{
    public class OsmResponseActions
    {
        public object Data { get; set; }
        public System.Action<OsmMessage, object> OnSuccess;
        public System.Action<OsmMessage, object> OnError;
        public List<OsmResponseStatus> Responses { get; set; }

        public OsmResponseActions()
        {
            Data = null;
            // Both callbacks default to no-ops, so they can be invoked without null checks when a
            // caller sets only one.
            OnSuccess = (msg, data) => { };
            OnError = (msg, data) => { };
            Responses = new List<OsmResponseStatus>();
        }

        public bool Answered
        {
            get
            {
                return Responses.Count > 0;
            }
        }

        public bool AllActionsDone
        {
            get
            {
                bool ret = false;
                // An empty list yields false; otherwise every status must have actionDone set. For
                // example, two responses with only one done gives false.
                if (Responses.Count > 0)
                {
                    ret = true;
                    foreach (OsmResponseStatus handler in Responses)
                    {
                        if (!handler.actionDone)
                        {
                            ret = false;
                        }
                    }
                }
                return ret;
            }
        }
    }
}
