using System.Net.Http;
using GaltaLio.DataContext;
using GaltaLio.Domain;
using GaltaLio.Exceptions;
using GaltaLio.Services.OsmCommandClient;
using Newtonsoft.Json;

#if RELEASE && ANDROID
using Android.Util;
#endif

namespace GaltaLio.Services.ConnectionService.OcsConnectionService.Steps
{
    public class OcsStepUnlockFirmwareUpdate : OcsStep<bool>
    {
        private readonly OsmDeviceBasicInfo _osmDevice;
        private readonly IServiceContext _serviceContext;
        private readonly NLog.ILogger _logger;
        private readonly string _updateFirmwareCode;
        private const string SuccessResult = "TMPUNLOCKFRMW:EOK";
        private const string ErrorResult = "TMPUNLOCKFRMW:EPERMISIONS";

        public OcsStepUnlockFirmwareUpdate(OcsClient ocsClient, OsmDeviceBasicInfo osmDevice, IServiceContext serviceContext, NLog.ILogger logger, string updateFirmwareCode)
            : base(ocsClient)
        {
            _osmDevice = osmDevice;
            _serviceContext = serviceContext;
            _logger = logger;
            _updateFirmwareCode = updateFirmwareCode;
        }

        public override bool Run()
        {
            bool result = false;
            var command = Commands.OcsCommandBuilder.UnlockFirmwareUpdate(_updateFirmwareCode);
            var unlockResult = _ocsClient.SendAnyCommand(_osmDevice, command);

            if (unlockResult.IsSuccessful)
            {
                result = unlockResult.Data.Response == SuccessResult;
                if (unlockResult.Data.Response == ErrorResult)
                {
                    throw new FirmwareUpdateException(true, false);
                }
            }

            return result;
        }
    }
}
