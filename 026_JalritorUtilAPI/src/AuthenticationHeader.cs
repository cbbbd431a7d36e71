/*
 * Builds Authorization header values for the Basic, Bearer and OAuth schemes, passing the token
 * through unchanged as the parameter, so for Basic the caller must supply already-encoded
 * credentials. Comunicacao's authentication setters use these builders.
 */
using System.Net.Http.Headers;

namespace Jalritor.Util.API
{
 #pragma warning disable CS1591 // Comentários de Documentação ausentes
    public class AuthenticationHeader
    {
        public AuthenticationHeaderValue AuthenticationBasic(string token)
        {
            return new AuthenticationHeaderValue("Basic", token);
        }

        public AuthenticationHeaderValue AuthenticationBaerer(string token)
        {
            return new AuthenticationHeaderValue("Bearer", token);
        }

        public AuthenticationHeaderValue AuthenticationOAuth(string token)
        {
            return new AuthenticationHeaderValue("OAuth", token);
        }
    }
 #pragma warning restore CS1591 // Comentários de Documentação ausentes
}
