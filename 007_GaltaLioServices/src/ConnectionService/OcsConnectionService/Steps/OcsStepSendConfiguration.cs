using System;
using GaltaLio.Domain;
using GaltaLio.Domain.Device;
using GaltaLio.Exceptions;
using GaltaLio.Resources;
using GaltaLio.Services.ConnectionService.OcsConnectionService.Models;
using GaltaLio.Services.OsmCommandClient;
using GaltaLio.Services.OsmCommandClient.Step;
using GaltaLio.Utils;
using System.Net.Http;
using System.Linq;
using Newtonsoft.Json;

#if RELEASE && ANDROID
using Android.Util;
#endif

namespace GaltaLio.Services.ConnectionService.OcsConnectionService.Steps
{
    public class OcsStepSendConfiguration : OcsStep<bool>
    {
        private readonly int deviceBufferSize = 448;

        private readonly IDevice _device;
        private readonly OsmDeviceBasicInfo _osmDevice;
        private readonly DeviceAttributesSet _deviceAttributesSet;
        private readonly IMemoryMapService _memoryMapService;
        private readonly ICrcService _crcService;
        private readonly ICryptographyService _cryptographyService;
        private readonly NLog.ILogger _logger;
        private readonly IServiceContext _serviceContext;

        public OcsStepSendConfiguration(OcsClient ocsClient, OsmDeviceBasicInfo osmDevice, DeviceAttributesSet deviceAttributesSet, IDevice device, ICrcService crcService, ICryptographyService cryptographyService, IMemoryMapService memoryMapService, NLog.ILogger logger, IServiceContext serviceContext, Guid connectionId)
			: base(ocsClient, connectionId)
        {
            _device = device;
            _osmDevice = osmDevice;
            _deviceAttributesSet = deviceAttributesSet;
            _memoryMapService = memoryMapService;
            _crcService = crcService;
            _cryptographyService = cryptographyService;
            _logger = logger;
            _serviceContext = serviceContext;
        }

        public override bool Run()
        {
            var configVersion = _deviceAttributesSet.Value(DeviceInfo.ConfigVersion);
            byte[] serializedConfig = _memoryMapService.Serialize(_device.Config, (int)configVersion);

            byte[] encryptedMemory = _cryptographyService.DecodeMemoryMap(serializedConfig, _device.SerialNumber.Value);
            int msgLen = encryptedMemory.Length;

            var crc32 = System.BitConverter.GetBytes(_crcService.GetCrc32(encryptedMemory, 4)).Reverse().ToArray();
            Functions.ReplaceArrayContent(encryptedMemory, crc32, 0);

            int addrBegin = 0;
            int addrEnd = deviceBufferSize;
            int deviceCommandId = 0;
            int memoryFrames = (msgLen / deviceBufferSize) + ((msgLen % deviceBufferSize == 0) ? 0 : 1);

            while (addrBegin <= msgLen)
            {
                if (!_serviceContext.ActiveConfigTasks.Contains(ConnectionId))
                {
                    throw new OperationCanceledException();
                }
                addrEnd = addrBegin + deviceBufferSize;
                var isEndOfAddress = (addrEnd >= msgLen);

                if (addrEnd > msgLen)
                {
                    addrEnd = msgLen;
                }

                byte cid = 0x01;
                if (isEndOfAddress)
                {
                    cid |= 0x04;
                }

                var restHex = OsmSendAnyCommandRaw.PrepareHexQuery(cid, addrBegin, addrEnd, encryptedMemory, addrBegin, addrEnd - addrBegin);
                _logger.Info($"Sending memory frame {deviceCommandId+1} of {memoryFrames} (0x{addrBegin:X4}-0x{addrEnd:X4}, len: 0x{addrEnd - addrBegin:X}): {restHex}");
                RestSharp.RestResponse<SendAnyCommandResponse> restResult = _ocsClient.SendAnyCommandRaw(_osmDevice, restHex);
                if (restResult.ErrorException != null)
                {
                    if (restResult.ErrorException.InnerException is System.IO.IOException)
                    {
                        throw restResult.ErrorException.InnerException;
                    }

                    if (restResult.ErrorException is HttpRequestException)
                    {
                        var osmResult = JsonConvert.DeserializeObject<OsmHttpResult>(Functions.ParseRestContent(restResult.Content));
                        throw new OcsResponseException(osmResult.Detail, osmResult.Title, osmResult.Status);
                    }
                }
                OsmHexCommand resp = OsmMessage.GetAnyCommand(restResult.Data.Response); //(byte8)

                _logger.Info($"Got memory frame {deviceCommandId + 1} of {memoryFrames} (0x{resp.iBegin:X4}-0x{resp.iEnd:X4}, len: 0x{(resp.iEnd - resp.iBegin):X}): {restResult.Content}");

                addrBegin += deviceBufferSize;
                ++deviceCommandId;
            }

            return true;
        }
    }
}
