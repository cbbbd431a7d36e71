/*
 * Token reply; Login reads tokenExpirationTime as a number of seconds.
 */
using System.Web;

namespace Jalritor.Integracoes.Bancos.Unicred.Model
{
    internal class AuthResponse
    {
        public string accessToken { get; set; }
        public string tokenExpirationTime { get; set; }
    }
}
