/*
 * Pairs a JSON body string with an HttpResponseHeaders collection.
 */
using System.Net.Http.Headers;

namespace Jalritor.Util.API.Entidades
{
    public class ResponseWithHeaders
    {
        public string Json { get; set; }
        public HttpResponseHeaders Headers { get; set; }
    }
}
