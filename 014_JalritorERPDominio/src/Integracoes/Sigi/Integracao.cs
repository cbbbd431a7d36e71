// Plain stand-in for the Sigi order import: each order Sigi posts is refused with a business error and nothing is
// stored.
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Integracoes.Sigi
{
    public class Integracao
    {
        public Integracao asNaoGerarErro()
        {
            return this;
        }

        public Integracao asGravarXMLSeErro()
        {
            return this;
        }

        public void IntegrarOrdemServico(string xml)
        {
            throw new RegraDeNegocioException("Importação de ordens de serviço do Sigi não disponível.");
        }
    }
}
