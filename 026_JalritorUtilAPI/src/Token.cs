/*
 * Reads the Authorization header from a set of request headers and returns its parameter when the
 * scheme is Bearer or Basic, compared case-insensitively. A missing header or a different scheme
 * gives an empty string.
 */
using System.Net.Http.Headers;

namespace Jalritor.Util.API
{
    public class Token
    {
        public string TokenBearer(HttpRequestHeaders httpRequestHeaders)
        {
            if (httpRequestHeaders.Authorization != null && httpRequestHeaders.Authorization.Scheme.ToLower().Equals("bearer"))
                return httpRequestHeaders.Authorization.Parameter;
            else
                return string.Empty;
        }

        public string TokenBasic(HttpRequestHeaders httpRequestHeaders)
        {
            if (httpRequestHeaders.Authorization != null && httpRequestHeaders.Authorization.Scheme.ToLower().Equals("basic"))
                return httpRequestHeaders.Authorization.Parameter;
            else
                return string.Empty;
        }
    }
}
