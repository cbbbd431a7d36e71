/*
 * Credentials object serialized as the JSON body of the login request.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class Login
    {
        public string user_name { get; set; }
        public string password { get; set; }
    }
}
