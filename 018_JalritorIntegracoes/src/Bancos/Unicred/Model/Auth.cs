/*
 * Login credentials serialized as the body of the Unicred grant-token request.
 */
using Jalritor.Integracoes.Bancos.Unicred.Model;
using System.Web;

namespace Jalritor.Integracoes.Bancos.Unicred.Model
{
    internal class Auth
    {
        public string nomeUsuario { get; set; }
        public string senha { get; set; }
    }
}
