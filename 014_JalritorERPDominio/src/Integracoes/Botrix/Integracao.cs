// Plain stand-in for the Botrix dashboard integration: after finding the data set's expression, the send to the
// dashboard service is refused with a business error.
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.Integracoes.Botrix
{
    public class Integracao
    {
        public void IntegrarConjuntoDadosExpressao(int codBotrixConjuntoDadosExpressao)
        {
            using (var db = new DataBaseEntities())
                new PesquisarRotinasAutomaticasBotrix(db).PesquisarConjuntoDadosExpressao(codBotrixConjuntoDadosExpressao);

            throw new RegraDeNegocioException("Integração com o Botrix não disponível.");
        }
    }
}
