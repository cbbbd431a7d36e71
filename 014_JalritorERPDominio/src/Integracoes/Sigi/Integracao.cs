// Plain stand-in for the Sigi order import: the tree holds neither the layout of the XML orders Sigi posts nor the
// Sigi tables' columns beyond their keys, so each order is refused with a business error and nothing is stored.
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
