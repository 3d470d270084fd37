using RestSharp;

namespace GaltaLio.Services.ConnectionService.OcsConnectionService.Models
{
    /// <summary>
    /// GET request to the binary command endpoint, which carries hex frames.
    /// </summary>
    public class SendAnyCommandRawRequest : RestRequest
    {
        public SendAnyCommandRawRequest()
            :base("/devices/commands/binary/any", Method.Get)
        {
        }
    }
}
