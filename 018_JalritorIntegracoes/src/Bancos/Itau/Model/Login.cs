/*
 * Field names of the OAuth client-credentials form: client id, client secret and grant type.
 */
namespace Jalritor.Integracoes.Bancos.Itau.Model
{
    class Login
    {
        public string client_id { get; set; }
        public string client_secret { get; set; }
        public string grant_type { get; set; }
        
    }
}
