using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Http;
using GaltaLio.Domain;
using GaltaLio.Services.ConnectionService.OcsConnectionService.Models;
using GaltaLio.Services.OsmCommandClient;
using GaltaLio.Services.OsmCommandClient.Step;
using GaltaLio.Utils;
using Newtonsoft.Json;
using RestSharp;
#if RELEASE && ANDROID
using Android.Util;
#endif

namespace GaltaLio.Services.ConnectionService.OcsConnectionService.Steps
{
    public class OcsStepGetAttribute : OcsStep<DeviceAttributesSet>
	{
        private readonly OsmClientWorkingMode _mode;
        private readonly OsmDeviceBasicInfo _osmDevice;
		private readonly IServiceContext _serviceContext;

        public OcsStepGetAttribute(OcsClient ocsClient, OsmClientWorkingMode mode, OsmDeviceBasicInfo osmDevice, IServiceContext serviceContext, Guid connectionId)
            : base(ocsClient, connectionId)
        {
            _mode = mode;
            _osmDevice = osmDevice;
			_serviceContext = serviceContext;
        }

		public override DeviceAttributesSet Run()
		{
			var attributes = new DeviceAttributesSet(_mode);
			var errors = new List<string>();

			foreach (var attribute in attributes.attributes)
			{
				if (!_serviceContext.ActiveConfigTasks.Contains(ConnectionId) && !_serviceContext.ActiveFirmwareTasks.Contains(ConnectionId))
				{
					throw new OperationCanceledException();
				}
				var command = Commands.OcsCommandBuilder.GetAttribute(attribute);
			    var result = _ocsClient.SendAnyCommand(_osmDevice, command);

				if (result.IsSuccessful)
				{
					attributes.Set(attribute.Name, result.Data.Response);
				}
				else
				{
				    if (result == null)
				    {
				        throw new OcsResponseException($"Device inaccessible ({OsmDevice})", "NoSuchDeviceException", HttpStatusCode.NotFound);
                    }
					if (result.ErrorException is HttpRequestException)
					{
                        if ((result.Content == null) && (result.ErrorException?.InnerException?.Message ?? "").Contains("prematurely"))
                        {
                            throw new OcsResponseException($"Device inaccessible ({OsmDevice})", "NoSuchDeviceException", HttpStatusCode.NotFound);
                        }
						var osmResult = JsonConvert.DeserializeObject<OsmHttpResult>(Functions.ParseRestContent(result.Content));

						throw new OcsResponseException(osmResult.Detail, osmResult.Title, osmResult.Status);
					}
					errors.Add($"{result.StatusCode} - {result.Content}");
				}
			}
			if (!attributes.AllHaveValues())
			{
				throw new OsmClientException("StepGetDeviceAttributes", errors);
			}
			return attributes;
		}

		private string OsmDevice => $"{_osmDevice.Type}_{_osmDevice.SerialNumber}";
	}
}
