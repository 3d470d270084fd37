using System;
using GaltaLio.Domain;
using GaltaLio.Services.ConnectionService.OcsConnectionService.Models;
using Newtonsoft.Json.Converters;
using RestSharp;
using RestSharp.Serializers.NewtonsoftJson;

namespace GaltaLio.Services.ConnectionService.OcsConnectionService
{
    public class OcsClient 
    {
        private readonly RestClient _client;
        private Func<string> _getToken;

        public OcsClient()
        {
            // When the variable is missing, the base URL becomes just "/api/v1".
            var ocsServiceUrl = Environment.GetEnvironmentVariable("INTEGRATIONS_SERVICES_OSM_COMMAND_SERVICE_URL");
            _client = new RestClient($"{ocsServiceUrl}/api/v1");
            _client.UseNewtonsoftJson();
        }

        public void SetToken(Func<string> getToken)
        {
            _getToken = getToken;
        }

        public void AddHeaders(RestRequest request)
        {
            request.AddHeader("content-type", "application/json");
            request.AddHeader("accept", "application/json");
            // SetToken must be called first; otherwise this throws because _getToken is null.
            request.AddHeader("authorization", _getToken());
        }

        public RestResponse<SendAnyCommandResponse> SendAnyCommand(OsmDeviceBasicInfo osmDevice, string command)
        {
            var request = new SendAnyCommandRequest();
            AddHeaders(request);
            request.AddBody(new SendAnyCommandRequestBody
            {
                DeviceType = osmDevice.Type,
                SerialNumber = osmDevice.SerialNumber,
                Command = command
            });
             
            return _client.ExecutePost<SendAnyCommandResponse>(request);
        }
        
        /// <summary>
        /// Same body as SendAnyCommand; only the request type, and so the endpoint, differs.
        /// </summary>
        public RestResponse<SendAnyCommandResponse> SendAnyCommandRaw(OsmDeviceBasicInfo osmDevice, string command)
        {
            var request = new SendAnyCommandRawRequest();
            AddHeaders(request);
            request.AddBody(new SendAnyCommandRequestBody
            {
                DeviceType = osmDevice.Type,
                SerialNumber = osmDevice.SerialNumber,
                Command = command
            });
            
            return _client.ExecutePost<SendAnyCommandResponse>(request);
        }
    }
}
