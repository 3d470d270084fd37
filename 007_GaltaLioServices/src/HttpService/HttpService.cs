/*
 * Sends JSON GET and POST requests to a backend whose base URL comes from the BACKEND_API_URL
 * environment variable, with a fixed fallback address. One RestClient built in the constructor
 * serves every call. Each method builds a fresh request, copies any supplied name/value pairs onto
 * it with AddParameter, executes it and passes request and response to LogRequest. Untyped methods
 * return the raw response, typed ones return only the deserialized Data, and only the typed Get
 * retries.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using GaltaLio.Services.HttpService.Utils;
using Newtonsoft.Json;
using NLog;
using RestSharp;

namespace GaltaLio.Services.HttpService
{
    public class HttpService : IHttpService
    {
        /// <summary>
        /// This is read once, when the type is first used, so changing the variable later has no
        /// effect.
        /// </summary>
        private static readonly string ServerApiUrl = Environment.GetEnvironmentVariable("BACKEND_API_URL") ?? @"http://backend.example/api/";
        private readonly RestClient _client;
        private readonly Logger _logger;

        public HttpService()
        {
            _client = new RestClient(ServerApiUrl);
            // RestSharp takes this value in milliseconds, giving 50 seconds per request.
            _client.Options.Timeout = 50000;
            // This is a process-wide static setting, and every constructed instance assigns it
            // again.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12;
            _logger = LogManager.GetCurrentClassLogger();
        }

        public RestResponse Post(string url, object body = null, ICollection<HttpHeader> headers = null)
        {
            var request = new RestRequest(url, Method.Post);
            request.RequestFormat = DataFormat.Json;

            if (headers != null)
            {
                foreach (var httpHeader in headers)
                {
                    request.AddParameter(httpHeader.Name, httpHeader.Value);
                }
            }

            if (body != null)
            {
                // With RequestFormat set to Json, the object is serialized as the JSON request
                // body; a null body sends no body at all.
                request.AddBody(body);
            }

            var response = _client.Execute(request);

            LogRequest(request, response);

            return response;
        }

        public TResult Post<TResult>(string url, object body) where TResult : new()
        {
            var request = new RestRequest(url, Method.Post);
            request.RequestFormat = DataFormat.Json;
            // Unlike the untyped Post, AddObject turns the body's public properties into separate
            // request parameters instead of a JSON body.
            request.AddObject(body);
            var response = _client.Execute<TResult>(request);

            LogRequest(request, response);

            // Only the deserialized Data is returned, so status and error details do not reach the
            // caller.
            return response.Data;
        }


        public RestResponse Get(string url, ICollection<HttpHeader> headers = null)
        {
            var request = new RestRequest(url, Method.Get);
            request.RequestFormat = DataFormat.Json;

            if (headers != null)
            {
                foreach (var httpHeader in headers)
                {
                    request.AddParameter(httpHeader.Name, httpHeader.Value);
                }
            }

            var response = _client.Execute(request);

            LogRequest(request, response);

            return response;
        }

        public async Task<RestResponse> GetAsync(string url, ICollection<HttpHeader> headers = null)
        {
            var request = new RestRequest(url, Method.Get);
            request.RequestFormat = DataFormat.Json;

            if (headers != null)
            {
                foreach (var httpHeader in headers)
                {
                    request.AddParameter(httpHeader.Name, httpHeader.Value);
                }
            }

            // This works like Get but is awaited, so it does not block the caller's thread, and it
            // makes no retries.
            var response = await _client.ExecuteAsync(request);

            LogRequest(request, response);

            return response;
        }

        public TResult Get<TResult>(string url, ICollection<HttpHeader> headers = null) where TResult : new()
        {
            var request = new RestRequest(url, Method.Get);
            request.RequestFormat = DataFormat.Json;

            if (headers != null)
                foreach (var httpHeader in headers)
                     request.AddParameter(httpHeader.Name, httpHeader.Value);


            RestResponse<TResult> response = null;
            // Up to three attempts reuse the same request and stop at the first non-null Data: a
            // null result followed by a filled one costs two calls.
            for (var i = 0; i < 3; i++)
            {
                response = _client.Execute<TResult>(request);
                LogRequest(request, response);

                if (response.Data != null)
                    break;
            }


            // After three null results this returns null, so callers must handle that case.
            return response.Data;
        }

        /// <summary>
        /// Builds, as a deferred function, one JSON document holding the request's resource,
        /// parameters, method and full URI together with the response's status, content, headers,
        /// responding URI and error message.
        /// </summary>
        private void LogRequest(RestRequest request, RestResponse response)
        {
            Func<string> message = () =>
            {
                var requestToLog = new
                {
                    resource = request.Resource,
                    // Parameters are custom anonymous objects in order to have the parameter type as a nice string
                    // otherwise it will just show the enum value
                    parameters = request.Parameters.Select(parameter => new
                    {
                        name = parameter.Name,
                        value = parameter.Value,
                        type = parameter.Type.ToString()
                    }),
                    // ToString() here to have the method as a nice string otherwise it will just show the enum value
                    method = request.Method.ToString(),
                    uri = _client.BuildUri(request),
                };

                var responseToLog = new
                {
                    statusCode = response.StatusCode,
                    content = response.Content,
                    headers = response.Headers,
                    // The Uri that actually responded (could be different from the requestUri if a redirection was
                    // involved)
                    responseUri = response.ResponseUri,
                    errorMessage = response.ErrorMessage,
                };

                return JsonConvert.SerializeObject(new { request = requestToLog, response = responseToLog });
            };
        }
    }
}
