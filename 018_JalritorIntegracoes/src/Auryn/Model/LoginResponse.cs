/*
 * Holds the token text returned by the login request.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class LoginResponse
    {
        public string token { get; set; }
    }
}
