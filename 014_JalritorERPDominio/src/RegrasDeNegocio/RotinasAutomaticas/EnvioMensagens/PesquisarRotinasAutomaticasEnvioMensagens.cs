/*
 * Loads one message-sending routine entity by its key. Find returns a row already tracked by a
 * shared context without querying the database again.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens
{
    public class PesquisarRotinasAutomaticasEnvioMensagens
    {
        private DataBaseEntities _db;

        public PesquisarRotinasAutomaticasEnvioMensagens(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasEnvioMensagens Pesquisar(int codConfiguracao)
        {
            var configuracao = _db.TAB_RotinasAutomaticasEnvioMensagens.Find(codConfiguracao);

            // A missing routine is reported as a business-rule exception asking the user to search
            // again, so callers never receive null.
            if (configuracao == null)
                throw new RegraDeNegocioException("Configuração de envio de mensagens não encontrada. Realize a pesquisa novamente.");

            return configuracao;
        }
    }
}
