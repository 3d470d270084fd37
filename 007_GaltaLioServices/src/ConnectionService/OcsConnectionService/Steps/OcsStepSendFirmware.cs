using System;
using System.Net.Http;
using GaltaLio.Domain;
using GaltaLio.Exceptions;
using GaltaLio.Models;
using GaltaLio.Services.ConnectionService.OcsConnectionService.Models;
using GaltaLio.Services.OsmCommandClient;
using GaltaLio.Services.OsmCommandClient.Step;
using GaltaLio.Utils;
using Newtonsoft.Json;
using RestSharp;

namespace GaltaLio.Services.ConnectionService.OcsConnectionService.Steps
{
    /// <summary>
    /// Uploads firmware in 448-byte chunks through the raw command endpoint; stops with
    /// OperationCanceledException once the connection leaves ActiveFirmwareTasks.
    /// </summary>
    public class OcsStepSendFirmware : OcsStep<bool>
    {
        private readonly int deviceBufferSize = 448;
		private readonly OsmDeviceBasicInfo _osmDevice;
        private readonly IServiceContext _serviceContext;
        private readonly byte[] _firmwareData;
		private readonly string _firmwareCode;
        private readonly NLog.ILogger _logger;

        private const string DeviceLockedStatusTag = "NOT SEND";
        private const string DeviceLockedTag = "DEV_LOCKED";

        public OcsStepSendFirmware(OcsClient ocsClient, OcsUploadFirmwareInputModel inputModel, IServiceContext serviceContext, NLog.ILogger logger, Guid connectionId) 
            : base(ocsClient, connectionId)
        {
            _serviceContext = serviceContext;
            _firmwareData = inputModel.FirmwareData;
            _osmDevice = inputModel.Device;
            _firmwareCode = inputModel.FirmwareCode;
            _logger = logger;
        }

        public override bool Run()
        {
            int newSize = _firmwareData.Length;

            int addrBegin = 0;
            int addrEnd = deviceBufferSize;
            int deviceCommandId = 0;
            // Frame count rounds up, e.g. 1000 bytes gives 2 full frames plus 1 partial, so 3.
            int memoryFrames = newSize / deviceBufferSize + ((newSize % deviceBufferSize == 0) ? 0 : 1);

            // The loop runs while addrBegin <= newSize, so when the length is an exact multiple of
            // 448 one extra empty frame is sent past the end; with 896 bytes that is a third frame
            // covering 896-896.
            while (addrBegin <= newSize)
            {
                if (!_serviceContext.ActiveFirmwareTasks.Contains(ConnectionId))
                {
                    throw new OperationCanceledException();
                }
                addrEnd = addrBegin + deviceBufferSize;
                // Computed before clamping so that a frame ending exactly at the data length still
                // counts as the last one.
                var isEndOfAddress = (addrEnd >= newSize);

                if (addrEnd > newSize)
                {
                    addrEnd = newSize;
                }

                // 0x02 marks a firmware frame and 0x04 marks the final frame; the configuration
                // upload uses 0x01 with the same final bit.
                byte cid = 0x02;
                if (isEndOfAddress)
                {
                    cid |= 0x04;
                }

                var restHex = OsmSendAnyCommandRaw.PrepareHexQuery(cid, addrBegin, addrEnd, _firmwareData, addrBegin, addrEnd - addrBegin);
                _logger.Info($"Sending firmware frame " + (deviceCommandId + 1) + " of " + memoryFrames + $" (0x{addrBegin:X4}-0x{addrEnd:X4}, len: 0x{(addrEnd - addrBegin):X}): " + restHex);
                RestSharp.RestResponse<SendAnyCommandResponse> restResult = _ocsClient.SendAnyCommandRaw(_osmDevice, restHex);

                // A locked device is reported through Status rather than a transport error, so it
                // is checked before ErrorException; the first flag is true only when Error reads
                // DEV_LOCKED.
                if (restResult.Data?.Status == DeviceLockedStatusTag)
                {
                    throw new FirmwareUpdateException(restResult.Data.Error == DeviceLockedTag, false);
                }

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
                // Reached with a null Data when the error is neither an IOException nor an
                // HttpRequestException.
                OsmHexCommand resp = OsmMessage.GetAnyCommand(restResult.Data.Response); //(byte8)

                _logger.Info($"Got memory frame {deviceCommandId + 1} of {memoryFrames} (0x{resp.iBegin:X4}-0x{resp.iEnd:X4}, len: 0x{(resp.iEnd - resp.iBegin):X}): {restResult.Content}");

                addrBegin += deviceBufferSize;
                ++deviceCommandId;
            }
            return true;
        }
    }
}
