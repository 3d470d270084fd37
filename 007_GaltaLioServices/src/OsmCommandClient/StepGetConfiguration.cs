using System;
using System.Threading;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    /// <summary>
    /// Reads the memory map: the first frame gives the config header, whose pool end is the size
    /// of the whole map; the other frames follow with a bounded number of requests in flight.
    /// </summary>
    public class StepGetConfiguration : OsmCommandClientOperation
    {
        private readonly OsmCommandClientOperationInterface _osmClient;

        public StepGetConfiguration(OsmCommandClientOperationInterface client)
        {
            _osmClient = client;
        }

        public byte[] Run(uint recvBufferSize, int readMultiPackets)
        {
            var frameSize = (int)recvBufferSize;
            _osmClient.Actions.ChangeProgressValue(0);

            var first = RunSingleCommand(_osmClient, _osmClient.CommandBuilder.GetDataConfiguration(0, frameSize), "Get memory frame 1");
            OsmHexCommand firstFrame = OsmMessage.GetAnyCommand(first);
            if (firstFrame.bytes.Length < frameSize)
            {
                _osmClient.Log.Error("Received frame too short or empty");
                _osmClient.SetTerminate();
                return null;
            }

            var configHeader = new ConfigHeader();
            configHeader.Deserialize(firstFrame.bytes);
            var memory = new byte[configHeader.PoolAddressEnd];
            Array.Copy(firstFrame.bytes, memory, Math.Min(memory.Length, firstFrame.bytes.Length));
            _osmClient.Log.Info($"Memory size: 0x{memory.Length:X}");

            ReadRange(_osmClient.CommandBuilder.GetDataConfiguration, memory, 0, frameSize, memory.Length, frameSize, readMultiPackets);

            _osmClient.Log.Info("Got configuration");
            return memory;
        }

        /// <summary>
        /// Reads [begin, end) in frames of frameSize bytes into target, where target[0] holds
        /// baseAddress. At most inFlight requests wait for answers at once.
        /// </summary>
        public void ReadRange(Func<int, int, OsmPacket> query, byte[] target, int baseAddress, int begin, int end, int frameSize, int inFlight)
        {
            var queued = 0;
            var got = 0;
            var address = begin;
            while (address < end && !_osmClient.IsTerminated())
            {
                if (queued - got >= inFlight)
                {
                    Thread.Sleep(5);
                    _osmClient.ProcessResponses();
                    continue;
                }

                var command = query(address, Math.Min(address + frameSize, end));
                _osmClient.SendCommandAsync(command, new OsmResponseActions
                {
                    OnSuccess = (msg, data) =>
                    {
                        got++;
                        OsmHexCommand frame = msg.GetAnyCommandResult();
                        if (frame.bytes.Length > 0)
                        {
                            Array.Copy(frame.bytes, 0, target, frame.iBegin - baseAddress, frame.bytes.Length);
                        }
                        _osmClient.Actions.Alive();
                        _osmClient.Actions.ChangeProgressValue(Functions.ChangeAsPercent(got * frameSize, end - begin));
                    },
                    OnError = (msg, data) =>
                    {
                        _osmClient.Log.Error("Error getting memory frame: " + msg.ErrorMessage);
                        _osmClient.SetTerminate();
                    }
                });
                queued++;
                address += frameSize;
                _osmClient.ProcessResponses();
            }

            _osmClient.WaitForAllProcessed();
        }

        /// <summary>
        /// Reads one numbered attribute, answered as "ATTRIBUTE(n):0x..."; 0 when there is none.
        /// </summary>
        public uint GetAttribute(DeviceInfo name)
        {
            var attribute = new DeviceAttribute(name);
            _osmClient.SendCommandBlocking(_osmClient.CommandBuilder.GetAttribute(attribute), new OsmResponseActions
            {
                OnSuccess = (msg, data) => attribute.SetValue(msg.SendAnyCommandResult),
                OnError = (msg, data) =>
                {
                    _osmClient.Log.Error($"Error getting attribute {name}: {msg.ErrorMessage}");
                    _osmClient.SetTerminate();
                }
            }, true);
            return attribute.Value;
        }
    }
}
