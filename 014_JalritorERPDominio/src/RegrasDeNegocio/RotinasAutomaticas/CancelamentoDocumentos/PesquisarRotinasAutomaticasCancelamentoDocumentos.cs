/*
 * Loads one document-cancellation routine by its code for editing, raising a business-rule error
 * instead of returning null when the row is missing.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.CancelamentoDocumentos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.CancelamentoDocumentos
{
    public class PesquisarRotinasAutomaticasCancelamentoDocumentos
    {
        private DataBaseEntities db;

        public PesquisarRotinasAutomaticasCancelamentoDocumentos(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Find checks entities already tracked by this context before querying, so a shared
        /// context can return an in-memory instance with unsaved changes.
        /// </summary>
        public ModelERP.TAB_RotinasAutomaticasCancelamentoDocumentos Pesquisar(int codConfiguracao)
        {
            var retorno = db.TAB_RotinasAutomaticasCancelamentoDocumentos.Find(codConfiguracao);

            if (retorno == null)
                throw new RegraDeNegocioException("Configuração de cancelamento de documentos não encontrada, realize a pesquisa novamente.");

            return retorno;
        }
    }
}
