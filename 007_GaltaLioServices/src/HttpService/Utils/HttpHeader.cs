/*
 * Holds one name/value pair that HttpService adds to outgoing requests.
 */
namespace GaltaLio.Services.HttpService.Utils
{
    public class HttpHeader
    {
        public string Name { get; set; }
        public string Value { get; set; }
    }
}
