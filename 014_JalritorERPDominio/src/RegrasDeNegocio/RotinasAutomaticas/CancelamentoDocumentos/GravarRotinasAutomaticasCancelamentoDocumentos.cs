/*
 * Saves a document-cancellation routine from its input model, then schedules its Hangfire job.
 * Gravar copies the scalar fields, links statuses, validates, attaches the entity as added or
 * modified, and then links companies, all in the shared context. Only when persisteEntidade is
 * true does it save and touch Hangfire; otherwise the caller must save. Both link helpers compare
 * stored and requested codes, removing stale link rows and adding new ones.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.CancelamentoDocumentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Botrix;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Linq;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.CancelamentoDocumentos
{
    public class GravarRotinasAutomaticasCancelamentoDocumentos
    {
        private DataBaseEntities db;

        public GravarRotinasAutomaticasCancelamentoDocumentos(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public ModelERP.TAB_RotinasAutomaticasCancelamentoDocumentos Gravar(MV_RotinasAutomaticasCancelamentoDocumentos configuracaoCancelamentoDocumentos, bool persisteEntidade)
        {
            ModelERP.TAB_RotinasAutomaticasCancelamentoDocumentos ent = new ModelERP.TAB_RotinasAutomaticasCancelamentoDocumentos();
            // Inserts validate with a default-constructed TipoDeValidacao; only edits switch it to
            // GRAVAR.
            TipoDeValidacao tipoDeValidacao = new TipoDeValidacao();
            try
            {

                // For inserts this stays empty, so unless the new time is empty too, the removal
                // call after saving runs with an empty old time.
                string horarioAntigo = string.Empty;

                if (configuracaoCancelamentoDocumentos.Edit)
                {
                    tipoDeValidacao = TipoDeValidacao.GRAVAR;
                    ent = db.TAB_RotinasAutomaticasCancelamentoDocumentos.Find(configuracaoCancelamentoDocumentos.Cod);
                    if (ent == null)
                        throw new RegraDeNegocioException("Configuração de cancelamento de documentos não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
                    // The previous time is kept so the job under it can be removed after a time
                    // change.
                    horarioAntigo = ent.HorarioExecucao;
                }

                ent.HorarioExecucao = configuracaoCancelamentoDocumentos.HorarioExecucao;
                ent.TempoPermanenciaStatus = configuracaoCancelamentoDocumentos.TempoPermanenciaStatus;
                ent.TipoDocumento = configuracaoCancelamentoDocumentos.TipoDocumento;
                ent.CodMotivoCancelamento = configuracaoCancelamentoDocumentos.CodMotivoCancelamento;
                ent.NaoEnviarAvisoFalha = configuracaoCancelamentoDocumentos.NaoEnviarAvisoFalha;
                ent.EnviarEmailFalha = configuracaoCancelamentoDocumentos.EnviarEmailFalha;
                ent.EnviarMensagemFalha = configuracaoCancelamentoDocumentos.EnviarMensagemFalha;
                ent.CodUsuariosMensagemFalha = configuracaoCancelamentoDocumentos.CodUsuariosMensagemFalha;
                ent.EmailFalha = configuracaoCancelamentoDocumentos.EmailFalha;
                // Statuses are linked before Validar runs, while companies are linked only after
                // the entity is added or marked modified.
                GravarStatus(ent, configuracaoCancelamentoDocumentos.CodPreVendaStatus);

                ent.Validar(tipoDeValidacao, db);

                // An edited entity came from Find and is marked Modified so all its columns are
                // written; a new one is added to the set.
                if (configuracaoCancelamentoDocumentos.Edit)
                    db.Entry(ent).State = System.Data.Entity.EntityState.Modified;
                else
                    db.TAB_RotinasAutomaticasCancelamentoDocumentos.Add(ent);

                GravarEmpresas(ent, configuracaoCancelamentoDocumentos.CodEmpresas);

                if (persisteEntidade)
                {
                    // Saving before scheduling gives a new routine its database Cod before the job
                    // is created.
                    db.SaveChanges();

                    UsuarioHangfire usuarioHangfire = new UsuarioHangfire(db);
                    if (usuarioHangfire.VerificaUsuarioExiste())
                    {
                        // string.Equals treats two nulls as equal. An edit from "08:00" to "09:00"
                        // calls removal with "08:00" before recreating the job, while an unchanged
                        // time only updates it.
                        if (!string.Equals(ent.HorarioExecucao, horarioAntigo))
                            new Hangfire.Jobs(db).RemoveJobCancelamentoDocumentos(ent.Cod, horarioAntigo);

                        new Hangfire.Jobs(db).CreateUpdateJobCancelamentoDocumentos(ent.Cod);
                    }
                    else
                        throw new RegraDeNegocioException("Configuração de cancelamento de documentos gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!").asWarning();
                }
                return ent;
            }
            catch (RegraDeNegocioException ex)
            {
                // Rewrapping keeps the message and nests the original as inner exception; other
                // exception types pass through as they are.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Syncs company links by set difference: stored {1,2} and requested {2,3} remove 1, add 3
        /// and leave 2 untouched. Except also drops duplicates, so requested {3,3} adds 3 once.
        /// </summary>
        private void GravarEmpresas(ModelERP.TAB_RotinasAutomaticasCancelamentoDocumentos configuracaoCancelamentoDocumentos, System.Collections.Generic.List<int> codEmpresas)
        {
            System.Collections.Generic.List<int> empresasRemover = new System.Collections.Generic.List<int>();
            System.Collections.Generic.List<int> empresasGravar = new System.Collections.Generic.List<int>();
            ModelERP.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas cancelamentoDocumentosEmpresas;

            // This checks for null, whereas GravarStatus checks Count; a non-null empty collection
            // still goes through Except and yields the full requested set.
            if (configuracaoCancelamentoDocumentos.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas != null)
            {
                var cadastradasAntes = configuracaoCancelamentoDocumentos.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Select(x => x.CodEmpresas).ToList();

                empresasRemover = cadastradasAntes.Except(codEmpresas).ToList();
                empresasGravar = codEmpresas.Except(cadastradasAntes).ToList();
            }
            else
            {
                // With no collection, the requested list is used as is, so a repeated code would
                // add one row per occurrence.
                empresasGravar = codEmpresas;
            }

            if (empresasRemover.Count > 0)
            {
                // Matching the parent Cod as well as the company code limits deletes to this
                // routine's own links.
                var deleteEmpresas = configuracaoCancelamentoDocumentos.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Where(x => x.CodRotinasAutomaticasCancelamentoDocumentos == configuracaoCancelamentoDocumentos.Cod && empresasRemover.Contains(x.CodEmpresas)).ToList();
                foreach (var deleteEmpresa in deleteEmpresas)
                {
                    db.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Remove(deleteEmpresa);
                }
            }

            foreach (int codEmpresa in empresasGravar)
            {
                cancelamentoDocumentosEmpresas = new ModelERP.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas();
                // FirstOrDefault yields null for an unknown company code, leaving the new link
                // without a company.
                cancelamentoDocumentosEmpresas.TAB_Empresas = db.TAB_Empresas.Where(x => x.Cod == codEmpresa).FirstOrDefault();
                cancelamentoDocumentosEmpresas.TAB_RotinasAutomaticasCancelamentoDocumentos = configuracaoCancelamentoDocumentos;

                db.TAB_RotinasAutomaticasCancelamentoDocumentosEmpresas.Add(cancelamentoDocumentosEmpresas);
            }
        }

        /// <summary>
        /// Same difference logic as GravarEmpresas, applied to pre-sale status links.
        /// </summary>
        private void GravarStatus(ModelERP.TAB_RotinasAutomaticasCancelamentoDocumentos configuracaoCancelamentoDocumentos, System.Collections.Generic.List<int> codPreVendaStatus)
        {
            System.Collections.Generic.List<int> statusRemover = new System.Collections.Generic.List<int>();
            System.Collections.Generic.List<int> statusGravar = new System.Collections.Generic.List<int>();
            ModelERP.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus cancelamentoDocumentosPreVendaStatus;

            // An empty stored set skips the difference and adds every requested code as given,
            // duplicates included.
            if (configuracaoCancelamentoDocumentos.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus.Count > 0)
            {
                var cadastradasAntes = configuracaoCancelamentoDocumentos.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus.Select(x => x.CodPreVendaStatus).ToList();

                statusRemover = cadastradasAntes.Except(codPreVendaStatus).ToList();
                statusGravar = codPreVendaStatus.Except(cadastradasAntes).ToList();
            }
            else
            {
                statusGravar = codPreVendaStatus;
            }

            if (statusRemover.Count > 0)
            {
                var deleteStatus = configuracaoCancelamentoDocumentos.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus.Where(x => x.CodRotinasAutomaticasCancelamentoDocumentos == configuracaoCancelamentoDocumentos.Cod && statusRemover.Contains(x.CodPreVendaStatus)).ToList();
                foreach (var deleteStat in deleteStatus)
                {
                    db.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus.Remove(deleteStat);
                }
            }

            foreach (int codStatus in statusGravar)
            {
                cancelamentoDocumentosPreVendaStatus = new ModelERP.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus();
                // An unknown status code leaves the link's status navigation null.
                cancelamentoDocumentosPreVendaStatus.TAB_PreVendaConfiguradorStatus = db.TAB_PreVendaConfiguradorStatus.Where(x => x.Cod == codStatus).FirstOrDefault();
                cancelamentoDocumentosPreVendaStatus.TAB_RotinasAutomaticasCancelamentoDocumentos = configuracaoCancelamentoDocumentos;

                db.TAB_RotinasAutomaticasCancelamentoDocumentosPreVendaStatus.Add(cancelamentoDocumentosPreVendaStatus);
            }
        }
    }
}
