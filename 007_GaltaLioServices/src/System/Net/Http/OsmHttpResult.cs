/*
 * Holds a title, an HTTP status code and detail text.
 */
using System.Net;

namespace System.Net.Http
{
    public class OsmHttpResult
    {
        public string Title { get; set; }
        public HttpStatusCode Status { get; set; }
        public string Detail { get; set; }
    }
}
