/*
 * Base for the wireless list queries, plus static helpers that strip a reply down to its list and
 * compare it with what was sent. ListsEqual treats the lists as unordered and demands a one-to-one
 * match.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public abstract class RemoteCommand_CpGetItems : OsmSendAnyCommand
    {
        public RemoteCommand_CpGetItems() : base()
        {
        }

        public RemoteCommand_CpGetItems(OsmCommandParams commandParams) : base(commandParams)
        {
        }

        /// <summary>
        /// devicesAdded must hold distinct strings, because each is added as a dictionary key and a
        /// duplicate makes Dictionary.Add throw.
        /// </summary>
        public static bool ListsEqual(List<string> devicesAdded, string devicesReadString)
        {
            bool ok = false;
            string answer = GetAnswer(devicesReadString);
            if (!string.IsNullOrEmpty(answer))
            {
                int countAdded = devicesAdded.Count;
                int countRead = -1;
                List<string> devicesRead = null;
                // EEMPTY means no devices. An answer with no colon after its first character
                // leaves countRead at -1, which never equals a list count.
                if (answer == "EEMPTY")
                {
                    countRead = 0;
                }
                else if (answer.IndexOf(":") > 0)
                {
                    // Items are comma-separated; for example, "1:AB,2:CD" gives two entries.
                    devicesRead = answer.Split(',').ToList();
                    countRead = devicesRead.Count;
                }
                if (countAdded == countRead)
                {
                    if (countAdded == 0)
                    {
                        ok = true;
                    }
                    else
                    {
                        // Counts each read entry against the added ones. An unknown entry fails at
                        // once, and any count other than 1 fails afterwards, so a repeated read
                        // entry is caught even when the totals agree.
                        Dictionary<string, int> dict = new Dictionary<string, int>();
                        foreach (string s in devicesAdded)
                        {
                            dict.Add(s, 0);
                        }
                        bool allFound = true;
                        foreach (string r in devicesRead)
                        {
                            if(dict.ContainsKey(r))
                            {
                                dict[r]++;
                            }
                            else
                            {
                                allFound = false;
                                break;
                            }
                        }
                        if(allFound)
                        {
                            foreach (KeyValuePair<string, int> pair in dict)
                            {
                                if (pair.Value != 1)
                                {
                                    allFound = false;
                                    break;
                                }
                            }
                        }
                        ok = allFound;
                    }
                }
            }
            return ok;
        }

        /// <summary>
        /// Returns the text after the first colon with trailing semicolons removed; for example,
        /// "X:1:AB,2:CD;" gives "1:AB,2:CD". No colon, or a colon at index 0, gives an empty
        /// string.
        /// </summary>
        public static string GetAnswer(string wirelessDevicesAnswerCmd)
        {
            string crop = "";
            int iColonIdx = wirelessDevicesAnswerCmd.IndexOf(":");
            if (iColonIdx > 0)
            {
                crop = wirelessDevicesAnswerCmd.Substring(iColonIdx + 1).TrimEnd(';');
            }
            return crop;
        }
    }
}
