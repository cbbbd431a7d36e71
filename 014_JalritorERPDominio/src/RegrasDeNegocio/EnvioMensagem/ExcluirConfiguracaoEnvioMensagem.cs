/*
 * Deletes a message-sending configuration by key. The entity's own Validar check for deletion runs
 * first, and the change is saved at once on the context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.EnvioMensagem
{
    public class ExcluirConfiguracaoEnvioMensagem
    {
        private DataBaseEntities db;
        public ExcluirConfiguracaoEnvioMensagem(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public void Excluir(int cod)
        {
            var configuracao = db.TAB_ConfiguradorEnvioMensagem.Find(cod);
            if (configuracao == null)
                throw new RegraDeNegocioException("Configuração para envio de mensagem não encontrada.");

            // If Validar throws, Remove and SaveChanges are never reached, so nothing is deleted.
            configuracao.Validar(Util.TipoDeValidacao.Excluir, db);

            db.TAB_ConfiguradorEnvioMensagem.Remove(configuracao);
            db.SaveChanges();
        }
    }
}
