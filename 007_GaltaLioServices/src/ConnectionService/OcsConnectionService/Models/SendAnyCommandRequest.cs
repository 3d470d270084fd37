using RestSharp;

namespace GaltaLio.Services.ConnectionService.OcsConnectionService.Models
{
    /// <summary>
    /// GET request to the text command endpoint, which carries commands such as GETATTRIBUTE.
    /// </summary>
    public class SendAnyCommandRequest : RestRequest
    {
        public SendAnyCommandRequest()
            :base("/devices/commands/any", Method.Get)
        {
        }
    }
}
