// Stand-in for the Cresol API client, which the repository does not hold: every call fails with a message saying the integration is not available.
using Jalritor.Integracoes.Bancos.Entidades;

namespace Jalritor.Integracoes.Bancos.Cresol
{
    /// <summary>
    /// Stand-in: there is no client for Cresol's API here (see Cresol), so asking for a token
    /// fails with the same message.
    /// </summary>
    public class Login
    {
        public Configuracao configuracao { get; private set; }

        public Login(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public Autenticacao GerarChaveTransacao()
        {
            throw Cresol.Indisponivel();
        }
    }
}
