/*
 * Polls a transport for reply bytes, gathers them as text until it ends with </packet>, and hands
 * each deserialized packet to OnResponseReceivedEvent. Parse runs until Terminate is set or the
 * transport reports a closed connection, keeping IsWorking true meanwhile so a controlling thread
 * can watch it.
 */
using System;
using System.Text;
using System.Threading;

namespace GaltaLio.Services.OsmCommandClient
{
    // prepared for using by separate thread class
    public class OsmResponseParser
    {
        const string StartTag = "<packet ";
        const string EndTag = "</packet>";
        const int BufferSize = 2048;

        INetConnection _transport;
        byte[] _buffer;

        public Action<OsmPacket> OnResponseReceivedEvent { get; set; }

        public bool Terminate { get; set; }

        public bool IsWorking { get; private set; }

        public OsmResponseParser(INetConnection transport)
        {
            _transport = transport;
            Terminate = false;
            IsWorking = false;
        }

        public void Parse()
        {
            _buffer = new byte[BufferSize];
            string s = "";
            IsWorking = true;
            int endTagLen = EndTag.Length;
            while (!Terminate)
            {
                // get response from device
                if (_transport.DataAvailable)
                {
                    int size = _transport.Read(_buffer, 0, BufferSize);
                    if (size > 0)
                    {
                        string xml = Encoding.UTF8.GetString(_buffer, 0, size);
                        s += xml;
                        // if response ends then parse it
                        if ((xml[xml.Length - 1] == '>') && (s.Length > endTagLen) && s.EndsWith(EndTag))
                        {
                            int begin = s.IndexOf(StartTag);
                            if (begin > -1)
                            {
                                if (begin > 0)
                                {
                                    s = s.Substring(begin);
                                }

                                // Deserialization errors and exceptions from the callback are
                                // swallowed, and the gathered text is cleared either way; the
                                // callback must be set, or packets are lost.
                                try
                                {
                                    foreach (OsmPacket packet in OsmResponseList.Deserialize(s).OsmPacketsList)
                                    {
                                        OnResponseReceivedEvent(packet);
                                    }
                                }
                                catch (Exception) { }
                                s = "";
                            }
                        }
                    }
                    else
                    {
                        // Read returning 0 right after DataAvailable means the connection closed.
                        IsWorking = false;
                        return; // lost connection
                    }
                }
                else
                {
                    // Waits 20 ms between polls while nothing is pending.
                    Thread.Sleep(20);
                }
            }
            IsWorking = false;
        }
    }
}
