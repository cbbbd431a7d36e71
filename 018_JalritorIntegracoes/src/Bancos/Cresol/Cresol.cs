// Stand-in for the Cresol API client, which the repository does not hold: every call fails with a message saying the integration is not available.
using System.Collections.Generic;
using Jalritor.Integracoes.Bancos.Entidades;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.Integracoes.Bancos.Cresol
{
    /// <summary>
    /// Stand-in: Bancos routes Cresol's slips here, but the repository holds no client for
    /// Cresol's API, so every call fails with a message saying so.
    /// </summary>
    internal class Cresol
    {
        public Configuracao configuracao { get; private set; }

        public Cresol(Configuracao configuracao)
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
            return new RegraDeNegocioException("A integração por API com o banco Cresol não está disponível.");
        }
    }
}
