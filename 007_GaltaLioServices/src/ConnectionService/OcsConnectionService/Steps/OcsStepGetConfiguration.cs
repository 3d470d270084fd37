using System;
using System.IO;
using System.Net.Http;
using GaltaLio.Domain;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Resources;
using GaltaLio.Services.ConnectionService.OcsConnectionService.Models;
using GaltaLio.Services.OsmCommandClient;
using GaltaLio.Utils;
using Newtonsoft.Json;
#if RELEASE && ANDROID
using Android.Util;
#endif

namespace GaltaLio.Services.ConnectionService.OcsConnectionService.Steps
{
    public class OcsStepGetConfiguration : OcsStep<byte[]>
    {
        private readonly int _recvBufferSize;
        private readonly OsmDeviceBasicInfo _osmDevice;
        private readonly NLog.ILogger _logger;
        private readonly IServiceContext _serviceContext;

        public OcsStepGetConfiguration(OcsClient ocsClient, OsmDeviceBasicInfo osmDevice, int recvBufferSize, NLog.ILogger logger, IServiceContext serviceContext, Guid connectionId)
            : base(ocsClient, connectionId)
        {
            _recvBufferSize = recvBufferSize;
            _osmDevice = osmDevice;
            _logger = logger;
            _serviceContext = serviceContext;
        }

        public override byte[] Run()
        {
            // first frame - aquire config header first (memory pool begin/end addresses)
            var configHeader = new ConfigHeader();
            byte[] byteMem = null;

            uint deviceMemorySize = 0;
            int deviceMemoryIncompleteFrames = 0;

            var firstHex = OsmSendAnyCommandRaw.PrepareHexQuery(0x8, 0, _recvBufferSize);
            _logger.Info("Query for memory frame 1: " + firstHex);
            RestSharp.RestResponse<SendAnyCommandResponse> firstResult = _ocsClient.SendAnyCommandRaw(_osmDevice, firstHex);
            if (firstResult.ErrorException != null)
            {
                if (firstResult.ErrorException.InnerException is IOException)
                {
                    throw firstResult.ErrorException.InnerException;
                }

                if (firstResult.ErrorException is HttpRequestException)
                {
                    var osmResult = JsonConvert.DeserializeObject<OsmHttpResult>(Functions.ParseRestContent(firstResult.Content));
                    throw new OcsResponseException(osmResult.Detail, osmResult.Title, osmResult.Status);
                }
            }

            OsmHexCommand firstFrame = OsmMessage.GetAnyCommand(firstResult.Data.Response); //(byte8)

            uint firstFrameLen = firstFrame.iEnd - firstFrame.iBegin;
            _logger.Info($"Got memory frame 1: len: 0x{firstFrameLen:X}, range: 0x{firstFrame.iBegin:X4}-0x{firstFrame.iEnd:X4}): {firstResult}");
            if (firstFrameLen < _recvBufferSize)
            {
                _logger.Info("Received frame too short or empty");
            }
            else
            {
                configHeader.Deserialize(firstFrame.bytes);

                uint junkDataThreshold = 0x100000; // 1 MiB
                if (configHeader.PoolAddressEnd < junkDataThreshold)
                {
                    byteMem = new byte[configHeader.PoolAddressEnd];
                    Array.Copy(firstFrame.bytes, 0, byteMem, 0, Math.Min(byteMem.Length, firstFrame.bytes.Length));
                }
                else
                {
                    _logger.Info($"Memory size greater than {junkDataThreshold} - junk data received?");
                }
            }

            // further frames, now we know full memory size to be acquired
            deviceMemorySize = configHeader.PoolAddressEnd;
            deviceMemoryIncompleteFrames = (int)deviceMemorySize / _recvBufferSize + ((deviceMemorySize % _recvBufferSize == 0) ? 0 : 1);
            _logger.Info($"Memory size: 0x{deviceMemorySize:X}");
            _logger.Info($"Total memory frames expected: {deviceMemoryIncompleteFrames}");

            int addrBegin = 0;
            int addrEnd = _recvBufferSize;

            for (int i = 1; i < deviceMemoryIncompleteFrames; ++i) // first frame done aleady
            {
                if (!_serviceContext.ActiveConfigTasks.Contains(ConnectionId))
                {
                    throw new OperationCanceledException();
                }
                addrBegin = i * _recvBufferSize;
                if ((deviceMemorySize - addrBegin == 0) || (i == (deviceMemoryIncompleteFrames - 1))) // last frame or frame aligned to area
                {
                    addrEnd = (int)deviceMemorySize;
                }
                else
                {
                    addrEnd = addrBegin + _recvBufferSize;
                }

                var restHex = OsmSendAnyCommandRaw.PrepareHexQuery(0x8, addrBegin, addrEnd);
                _logger.Info($"Query for memory frame {(i+1)} of {deviceMemoryIncompleteFrames} (0x{addrBegin:X4}-0x{addrEnd:X4}, len: 0x{(addrEnd - addrBegin):X}): {restHex}");
                RestSharp.RestResponse<SendAnyCommandResponse> restResult = _ocsClient.SendAnyCommandRaw(_osmDevice, restHex);
                if (restResult.ErrorException != null)
                {
                    if (restResult.ErrorException.InnerException is IOException)
                    {
                        throw restResult.ErrorException.InnerException;
                    }

                    if (restResult.ErrorException is HttpRequestException)
                    {
                        var osmResult = JsonConvert.DeserializeObject<OsmHttpResult>(Functions.ParseRestContent(restResult.Content));
                        throw new OcsResponseException(osmResult.Detail, osmResult.Title, osmResult.Status);
                    }
                }

                OsmHexCommand restFrame = OsmMessage.GetAnyCommand(restResult.Data.Response); //(byte8)
                _logger.Info($"Got memory frame {(i + 1)} of {deviceMemoryIncompleteFrames} (0x{restFrame.iBegin:X4}-0x{restFrame.iEnd:X4}, len: 0x{(restFrame.iEnd - restFrame.iBegin):X}): {restResult}");
                Array.Copy(restFrame.bytes, 0, byteMem, restFrame.iBegin, restFrame.bytes.Length);
            }

            _logger.Info("Got configuration");

            return byteMem;
        }
    }
}
