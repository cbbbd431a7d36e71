/*
 * Login request with token and password, and its reply carrying either a token or an Error.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    internal class Login
    {
        public string pp_token { get; set; }
        public string password { get; set; }
    }

    internal class LoginResponse
    {
        public string token { get; set; }
        public Error error { get; set; }
    }
}
