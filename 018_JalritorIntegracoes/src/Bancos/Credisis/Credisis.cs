// Stand-in for the Credisis API client, which the repository does not hold: every call fails with a message saying the integration is not available.
using System.Collections.Generic;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Integracoes.Bancos.Credisis
{
    /// <summary>
    /// Stand-in: Bancos routes Credisis's slips here, but the repository holds no client for
    /// Credisis's API, so every call fails with a message saying so.
    /// </summary>
    internal class Credisis
    {
        public Configuracao configuracao { get; private set; }

        public Credisis(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public Entidades.Boleto GerarBoleto(Entidades.Boleto boleto)
        {
            throw Indisponivel();
        }

        public string CancelarBoleto(BoletoCancelamento boletoCancelamento)
        {
            throw Indisponivel();
        }

        public List<ConsultarBoletoResponse> ConsultarBoleto(Dictionary<string, object> filtros)
        {
            throw Indisponivel();
        }

        internal static RegraDeNegocioException Indisponivel()
        {
            return new RegraDeNegocioException("A integração por API com o banco Credisis não está disponível.");
        }
    }

    /// <summary>
    /// Stand-in, like Credisis: the slip status check has no client here either.
    /// </summary>
    public class Boleto
    {
        public Configuracao configuracao { get; private set; }

        public Boleto(Configuracao configuracao)
        {
            this.configuracao = configuracao;
        }

        public void VerificarStatusBoletos()
        {
            throw Credisis.Indisponivel();
        }
    }
}
