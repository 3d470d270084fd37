/*
 * HTTP client contract built on RestSharp that returns raw RestResponse objects, with optional
 * header collections and typed overloads that produce a TResult.
 */
using System.Collections.Generic;
using RestSharp;
using System.Threading.Tasks;
using GaltaLio.Services.HttpService.Utils;

namespace GaltaLio.Services.HttpService {
    public interface IHttpService {
        RestResponse Post(string url, object body = null, ICollection<HttpHeader> headerCollection = null);
        /// <summary>
        /// Unlike the RestResponse overload, the typed Post accepts no headers. The new()
        /// constraint requires TResult to have a public parameterless constructor.
        /// </summary>
        TResult Post<TResult>(string url, object body) where TResult : new();

        RestResponse Get(string url, ICollection<HttpHeader> headers = null);
        Task<RestResponse> GetAsync(string url, ICollection<HttpHeader> headers = null);
        TResult Get<TResult>(string url, ICollection<HttpHeader> headers = null) where TResult : new();
    }
}
