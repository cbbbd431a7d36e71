/*
 * Deletes one document-cancellation routine configuration by its code. It loads the record, runs
 * the entity's deletion validation, removes and saves it, and only then removes its scheduled
 * cancellation job, when the Hangfire user exists. An unknown code raises a business-rule
 * exception before anything changes.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.CancelamentoDocumentos
{
    /// <summary>
    /// Regras referente a exclusão de configuração de cancelamento de documentos
    /// </summary>
    public class ExcluirRotinasAutomaticasCancelamentoDocumentos
    {
        DataBaseEntities db;
        public ExcluirRotinasAutomaticasCancelamentoDocumentos(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Realiza a exclusão de configuração de cancelamento de documentos
        /// </summary>
        /// <param name="codRotinasAutomaticasCancelamentoDocumentos">Cod da configuração que será excluída</param>
        public void Excluir(int codRotinasAutomaticasCancelamentoDocumentos)
        {
            var pai = db.TAB_RotinasAutomaticasCancelamentoDocumentos.Find(codRotinasAutomaticasCancelamentoDocumentos);
            if (pai == null)
                throw new RegraDeNegocioException("Configuração de Cancelamento de Documentos não encontrada para ser excluída. Verifique!");

            // The execution time is read before removal because the job removal after saving needs
            // it to locate the job.
            var horarioExecucao = pai.HorarioExecucao;
            pai.Validar(TipoDeValidacao.Excluir, db);
            db.TAB_RotinasAutomaticasCancelamentoDocumentos.Remove(pai);
            // If saving throws, the exception leaves the method here and the scheduled job is not
            // removed.
            db.SaveChanges();

            var usuarioHangfire = new UsuarioHangfire(db);
            if (usuarioHangfire.VerificaUsuarioExiste())
                new Jobs(db).RemoveJobCancelamentoDocumentos(codRotinasAutomaticasCancelamentoDocumentos, horarioExecucao);
        }
    }
}
