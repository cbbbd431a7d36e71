/*
 * Creates or updates a financial alert routine from its view model. It copies the settings onto a
 * new or loaded entity, replaces the de-para mappings, syncs the company and title-situation link
 * rows, validates, and queues the insert or update on the shared context. When persisteEntidade is
 * true it saves and then creates or refreshes the routine's Hangfire job, removing the old job
 * first if the send time changed. When it is false nothing is saved, and the caller commits later
 * through the same context.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.DePara;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.Conn;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.AlertaFinanceiro
{
    public class GravarRotinasAutomaticasAlertaFinanceiro
    {
        private DataBaseEntities _db;

        public GravarRotinasAutomaticasAlertaFinanceiro(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasAlertaFinanceiro Gravar(
            MV_RotinasAutomaticasAlertaFinanceiro mvRotinasAutomaticasAlertaFinanceiro, bool persisteEntidade)
        {
            var alertaFinanceiro = new TAB_RotinasAutomaticasAlertaFinanceiro();
            // Emissao is the validation type for a new routine; the edit branch switches it to
            // Atualizacao.
            var tipoDeValidacao = TipoDeValidacao.Emissao;

            try
            {
                // For a new routine this stays empty. A send time such as "08:00" then differs
                // from it, so RemoveJobAlertaFinanceiro is called with an empty time before the
                // job is created.
                var horaEnvioAtual = string.Empty;

                //Editando
                if (mvRotinasAutomaticasAlertaFinanceiro.Edit)
                {
                    tipoDeValidacao = TipoDeValidacao.Atualizacao;

                    // Find returns a tracked entity, so the assignments below change the loaded
                    // row in place.
                    alertaFinanceiro =
                        _db.TAB_RotinasAutomaticasAlertaFinanceiro.Find(mvRotinasAutomaticasAlertaFinanceiro.Cod);

                    if (alertaFinanceiro == null)
                        throw new RegraDeNegocioException(
                            "Configuração de alerta financeiro não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    // The stored send time is captured before it is overwritten, so the job for
                    // the old time can still be removed after saving.
                    horaEnvioAtual = alertaFinanceiro.HorarioEnvio;
                }

                alertaFinanceiro.Descricao = mvRotinasAutomaticasAlertaFinanceiro.Descricao;
                alertaFinanceiro.NumeroDias = mvRotinasAutomaticasAlertaFinanceiro.DiasAlerta;
                alertaFinanceiro.CodTemplatesMensagens = mvRotinasAutomaticasAlertaFinanceiro.CodTemplatesMensagens;
                alertaFinanceiro.TipoAnalise = mvRotinasAutomaticasAlertaFinanceiro.TipoAnalise;
                alertaFinanceiro.HorarioEnvio = mvRotinasAutomaticasAlertaFinanceiro.HorarioEnvio;
                alertaFinanceiro.TipoAnaliseData = mvRotinasAutomaticasAlertaFinanceiro.TipoAnaliseData;
                alertaFinanceiro.EnviarBoletos = mvRotinasAutomaticasAlertaFinanceiro.EnviarCopiaBoletos;
                alertaFinanceiro.EnviarOrdemEntrega = mvRotinasAutomaticasAlertaFinanceiro.EnviarOrdemEntrega;
                alertaFinanceiro.GravarHistoricoCobrancaTitulo =
                    mvRotinasAutomaticasAlertaFinanceiro.GravarHistoricoCobrancaTitulo;
                alertaFinanceiro.AssuntoEmail = mvRotinasAutomaticasAlertaFinanceiro.AssuntoEmail;
                alertaFinanceiro.TextoEnvio = mvRotinasAutomaticasAlertaFinanceiro.TextoEnvio;
                alertaFinanceiro.NaoEnviarAvisoFalha = mvRotinasAutomaticasAlertaFinanceiro.NaoEnviarAvisoFalha;
                alertaFinanceiro.EnviarEmailFalha = mvRotinasAutomaticasAlertaFinanceiro.EnviarEmailFalha;
                alertaFinanceiro.EnviarMensagemFalha = mvRotinasAutomaticasAlertaFinanceiro.EnviarMensagemFalha;
                alertaFinanceiro.CodUsuariosMensagemFalha = mvRotinasAutomaticasAlertaFinanceiro.CodUsuariosMensagemFalha;
                alertaFinanceiro.TelefoneMensagemFalha = mvRotinasAutomaticasAlertaFinanceiro.TelefoneMensagemFalha;
                alertaFinanceiro.EmailFalha = mvRotinasAutomaticasAlertaFinanceiro.EmailFalha;
                alertaFinanceiro.TipoFiltroBoleto = mvRotinasAutomaticasAlertaFinanceiro.TipoFiltroBoleto;
                alertaFinanceiro.FormaEnvio = mvRotinasAutomaticasAlertaFinanceiro.FormaEnvio;
                alertaFinanceiro.CodConfiguradorProvedores = mvRotinasAutomaticasAlertaFinanceiro.CodConfiguradorProvedores;
                alertaFinanceiro.EnviarNotaFiscal = mvRotinasAutomaticasAlertaFinanceiro.EnviarCopiaNf;

                // The collection is replaced with fresh rows from MapearEntidade, none carrying a
                // Cod. A null DePara throws here, and the exception is not caught below.
                alertaFinanceiro.TAB_RotinasAutomaticasAlertaFinanceiroDePara = mvRotinasAutomaticasAlertaFinanceiro.DePara
                    .Select(x => x.MapearEntidade()).ToList();

                // Link rows are attached through navigation properties, so for a new routine they
                // are saved together with it even though its Cod is not generated yet.
                GravarEmpresas(alertaFinanceiro, mvRotinasAutomaticasAlertaFinanceiro.CodEmpresas);
                GravarFinanceiroTitulosSituacao(alertaFinanceiro, mvRotinasAutomaticasAlertaFinanceiro.CodFinanceiroTitulosSituacao);

                alertaFinanceiro.Validar(tipoDeValidacao, _db);

                // On edit, the stored de-para rows are deleted through ExcluirDePara and the
                // entity is marked Modified, so the mapping rows assigned above take their place
                // on save.
                if (mvRotinasAutomaticasAlertaFinanceiro.Edit)
                {
                    new ExcluirDePara(_db).ExcluirRange(alertaFinanceiro.Cod);
                    _db.Entry(alertaFinanceiro).State = System.Data.Entity.EntityState.Modified;
                }
                else
                {
                    _db.TAB_RotinasAutomaticasAlertaFinanceiro.Add(alertaFinanceiro);
                }

                // When false, all changes stay pending on _db and no Hangfire work runs; the
                // caller must call SaveChanges on the same context.
                if (persisteEntidade)
                {
                    _db.SaveChanges();

                    var possuiUsuarioHangFire = new Hangfire.UsuarioHangfire(_db).VerificaUsuarioExiste();
                    // The flag is read from the first entry of a separate Conn's database list,
                    // and a null list counts as false.
                    var utilizarRotinasAutomaticas = possuiUsuarioHangFire &&
                        (new Conn(false, true).connection.DataBase?.FirstOrDefault().UtilizarRotinasAutomaticas ?? false);

                    if (possuiUsuarioHangFire && utilizarRotinasAutomaticas) //Significa que esta ativo!
                    {
                        // A changed send time removes the job registered under the old time before
                        // the job for this routine code is created or updated. For example, moving
                        // from "08:00" to "09:00" removes the 08:00 job.
                        if (!string.Equals(alertaFinanceiro.HorarioEnvio, horaEnvioAtual))
                            new Hangfire.Jobs(_db).RemoveJobAlertaFinanceiro(alertaFinanceiro.Cod, horaEnvioAtual);

                        new Hangfire.Jobs(_db).CreateUpdateJobAlertaFinanceiro(alertaFinanceiro.Cod);
                    }
                    else
                        throw new RegraDeNegocioException(
                            "Configuração de alerta financeiro gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!")
                            .asWarning();
                }
                return alertaFinanceiro;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business errors are rethrown with the same message and the original as inner
                // exception; other exception types pass through unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
        
        /// <summary>
        /// Diffs the company codes already linked to the routine against the requested ones. Stored
        /// codes missing from the request are removed, new codes get a link row, and codes in both
        /// are left alone. For example, stored {1,2} and requested {2,3} removes 1 and adds 3.
        /// </summary>
        private void GravarEmpresas(TAB_RotinasAutomaticasAlertaFinanceiro alertaFinanceiro, List<int> codEmpresas)
        {
            var empresasRemover = new List<int>();
            var empresasInserir = new List<int>();

            TAB_RotinasAutomaticasAlertaFinanceiroEmpresas gravarRotinas = null;

            // A null collection means no stored links, so the requested list is used as is.
            // Duplicate codes then each get a row, whereas Except in the other branch drops
            // duplicates.
            if (alertaFinanceiro.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas != null)
            {
                var codEmpresasNoBanco = alertaFinanceiro.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas.Select(x => x.CodEmpresas).ToList();

                empresasRemover = codEmpresasNoBanco.Except(codEmpresas).ToList();
                empresasInserir = codEmpresas.Except(codEmpresasNoBanco).ToList();
            }
            else
            {
                empresasInserir = codEmpresas;
            }

            if (empresasRemover.Count > 0)
            {
                // Only rows whose routine code matches this routine are removed from the context.
                var dePara = alertaFinanceiro.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas
                    .Where(x => x.CodRotinasAutomaticasAlertaFinanceiro == alertaFinanceiro.Cod &&
                                empresasRemover.Contains(x.CodEmpresas)).ToList();
                _db.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas.RemoveRange(dePara);
            }

            foreach (var codEmpresa in empresasInserir)
            {
                gravarRotinas = new TAB_RotinasAutomaticasAlertaFinanceiroEmpresas();
                // The company is looked up by code. An unknown code leaves TAB_Empresas null on
                // the new link row.
                gravarRotinas.TAB_Empresas = _db.TAB_Empresas.Where(x => x.Cod == codEmpresa).FirstOrDefault();
                gravarRotinas.TAB_RotinasAutomaticasAlertaFinanceiro = alertaFinanceiro;

                _db.TAB_RotinasAutomaticasAlertaFinanceiroEmpresas.Add(gravarRotinas);
            }
        }

        /// <summary>
        /// Applies the same remove-and-insert diff as GravarEmpresas to the title situation codes,
        /// with the same null handling and duplicate behaviour.
        /// </summary>
        private void GravarFinanceiroTitulosSituacao(TAB_RotinasAutomaticasAlertaFinanceiro alertaFinanceiro, List<int> codFinanceiroTitulosSituacao)
        {
            var financeiroTitulosSituacaoRemover = new List<int>();
            var financeiroTitulosSituacaoInserir = new List<int>();

            TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao gravarTitulosSituacao = null;

            if (alertaFinanceiro.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao != null)
            {
                var codTitulosSituacoesNoBanco = alertaFinanceiro.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao.Select(x => x.CodFinanceiroTitulosSituacao).ToList();

                financeiroTitulosSituacaoRemover = codTitulosSituacoesNoBanco.Except(codFinanceiroTitulosSituacao).ToList();
                financeiroTitulosSituacaoInserir = codFinanceiroTitulosSituacao.Except(codTitulosSituacoesNoBanco).ToList();
            }
            else
            {
                financeiroTitulosSituacaoInserir = codFinanceiroTitulosSituacao;
            }

            if (financeiroTitulosSituacaoRemover.Count > 0)
            {
                var dePara = alertaFinanceiro.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao
                    .Where(x => x.CodRotinasAutomaticasAlertaFinanceiro == alertaFinanceiro.Cod &&
                                financeiroTitulosSituacaoRemover.Contains(x.CodFinanceiroTitulosSituacao)).ToList();
                _db.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao.RemoveRange(dePara);
            }

            foreach (var codTitulosSituacao in financeiroTitulosSituacaoInserir)
            {
                gravarTitulosSituacao = new TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao();
                // An unknown situation code leaves TAB_FinanceiroTitulosSituacao null. The link
                // reaches the routine through the navigation property, as for companies.
                gravarTitulosSituacao.TAB_FinanceiroTitulosSituacao = _db.TAB_FinanceiroTitulosSituacao.Where(x => x.Cod == codTitulosSituacao).FirstOrDefault();
                gravarTitulosSituacao.TAB_RotinasAutomaticasAlertaFinanceiro = alertaFinanceiro;
                _db.TAB_RotinasAutomaticasAlertaFinanceiroTitulosSituacao.Add(gravarTitulosSituacao);
            }
        }
    }
}
