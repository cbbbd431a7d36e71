/*
 * Inserts or updates a remittance/return integration configuration, reconciles its bank and
 * company link rows against the requested code lists, validates it, and can commit it and resync
 * its Hangfire job. Gravar copies the scalar fields first, then calls GravarBancos and then
 * GravarEmpresas. Both helpers read TipoIntegracao and FazerBaixaLiquidacaoTitulos from the
 * entity, so the copy must come before them. Each helper compares the stored codes with the
 * requested ones, deletes the links no longer wanted, and adds new ones through the same context.
 * Validation and the Add or Modified state come last, and SaveChanges runs only when
 * persisteEntidade is true.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.IntegracaoRemessasRetornos.Entidades;
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.IntegracaoRemessasRetornos
{
    public class GravarIntegracaoRemessasRetornos
    {
        private DataBaseEntities _db;

        #region Construtor
        public GravarIntegracaoRemessasRetornos(DataBaseEntities db = null)
        {
            if (db != null)
            {
                _db = db;
            }
            else
            {
                _db = new DataBaseEntities();
            }
        }
        #endregion

        #region Gravar

        /// <summary>
        /// Business-rule exceptions are rewrapped with the same message and the original as inner
        /// exception; other exceptions pass through unchanged.
        /// </summary>
        public TAB_RotinasAutomaticasIntegracaoRemessasRetornos Gravar(MV_IntegracaoRemessasRetornos integracaoRemessasRetornos, bool persisteEntidade)
        {
            try
            {
                TAB_RotinasAutomaticasIntegracaoRemessasRetornos tabRotinasAutomaticasIntegracaoRemessasRetornos;

                TipoDeValidacao validacao;

                string expressaoCrontabAnterior = string.Empty;

                // A positive Cod means update: the row is loaded into this context and its current
                // cron expression is saved for the job comparison after the save; zero or negative
                // creates a new entity.
                if (integracaoRemessasRetornos.Cod > 0)
                {
                    validacao = TipoDeValidacao.Alteracao;

                    tabRotinasAutomaticasIntegracaoRemessasRetornos = _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos.Find(integracaoRemessasRetornos.Cod);

                    if (tabRotinasAutomaticasIntegracaoRemessasRetornos == null)
                        throw new RegraDeNegocioException("Configuração de integração de remessas/retornos não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    expressaoCrontabAnterior = tabRotinasAutomaticasIntegracaoRemessasRetornos.ExpressaoCrontab;
                }
                else
                {
                    validacao = TipoDeValidacao.Inclusao;

                    tabRotinasAutomaticasIntegracaoRemessasRetornos = new TAB_RotinasAutomaticasIntegracaoRemessasRetornos();
                }

                // These assignments must precede GravarBancos and GravarEmpresas, because those
                // methods decide what to add from the new TipoIntegracao and
                // FazerBaixaLiquidacaoTitulos values, not the stored ones.
                tabRotinasAutomaticasIntegracaoRemessasRetornos.Descricao = integracaoRemessasRetornos.Descricao;
                tabRotinasAutomaticasIntegracaoRemessasRetornos.ExpressaoCrontab = integracaoRemessasRetornos.ExpressaoCrontab;
                tabRotinasAutomaticasIntegracaoRemessasRetornos.DataBase = integracaoRemessasRetornos.DataBase;
                tabRotinasAutomaticasIntegracaoRemessasRetornos.FazerBaixaLiquidacaoTitulos = integracaoRemessasRetornos.FazerBaixaLiquidacaoTitulos;
                tabRotinasAutomaticasIntegracaoRemessasRetornos.FinalidadeIntegracao = integracaoRemessasRetornos.FinalidadeIntegracao;
                tabRotinasAutomaticasIntegracaoRemessasRetornos.TipoIntegracao = integracaoRemessasRetornos.TipoIntegracao;
                tabRotinasAutomaticasIntegracaoRemessasRetornos.NaoEnviarAvisoFalha = integracaoRemessasRetornos.NaoEnviarAvisoFalha;
                tabRotinasAutomaticasIntegracaoRemessasRetornos.EnviarEmailFalha = integracaoRemessasRetornos.EnviarEmailFalha;
                tabRotinasAutomaticasIntegracaoRemessasRetornos.EnviarMensagemFalha = integracaoRemessasRetornos.EnviarMensagemFalha;
                tabRotinasAutomaticasIntegracaoRemessasRetornos.CodUsuariosMensagemFalha = integracaoRemessasRetornos.CodUsuariosMensagemFalha;
                tabRotinasAutomaticasIntegracaoRemessasRetornos.EmailFalha = integracaoRemessasRetornos.EmailFalha;

                GravarBancos(tabRotinasAutomaticasIntegracaoRemessasRetornos, integracaoRemessasRetornos.CodBancos);

                GravarEmpresas(tabRotinasAutomaticasIntegracaoRemessasRetornos, integracaoRemessasRetornos.CodEmpresas);

                // Validation runs after the link changes are queued, so it checks the entity with
                // its final scalar values.
                tabRotinasAutomaticasIntegracaoRemessasRetornos.Validar(validacao, _db);

                // An update marks the loaded entity Modified so every scalar column is written; a
                // new one is added to its set.
                if (integracaoRemessasRetornos.Cod > 0)
                    _db.Entry(tabRotinasAutomaticasIntegracaoRemessasRetornos).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornos.Add(tabRotinasAutomaticasIntegracaoRemessasRetornos);

                // When persisteEntidade is false, nothing is saved and the job is untouched; the
                // changes stay pending in the shared context.
                if (persisteEntidade)
                {
                    _db.SaveChanges();

                    if (new UsuarioHangfire(_db).VerificaUsuarioExiste())
                    {
                        // String.Equals compares ordinally, and a null expression differs from the
                        // initial empty string. A new record, or any schedule edit, therefore
                        // removes the job before CreateUpdate recreates it for this Cod.
                        if (!String.Equals(tabRotinasAutomaticasIntegracaoRemessasRetornos.ExpressaoCrontab, expressaoCrontabAnterior))
                            new Jobs(_db).RemoveJobIntegracaoRemessasRetornos(tabRotinasAutomaticasIntegracaoRemessasRetornos);

                        new Jobs(_db).CreateUpdateJobIntegracaoRemessasRetornos(tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod);
                    }
                    else
                        throw new RegraDeNegocioException("Configuração de integração de remessas/retornos gravada/atualizada com sucesso, porém houve falha ao gravar/atualizar a tarefa do hangfire! Para que a aplicação do Hangfire funcione corretamente é necessário reiniciar o IIS!").asWarning();
                }

                return tabRotinasAutomaticasIntegracaoRemessasRetornos;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
        #region Bancos
        /// <summary>
        /// Removals run for every integration type, but additions happen only when the type is not
        /// Retorno; with Retorno, deselected companies are still unlinked, and none are linked.
        /// </summary>
        private void GravarEmpresas(TAB_RotinasAutomaticasIntegracaoRemessasRetornos tabRotinasAutomaticasIntegracaoRemessasRetornos,
                                                   List<int> codEmpresas)
        {
            var empresasRemover = new List<int>();

            var empresasParaSeremAdicionadas = new List<int>();

            // With a non-null collection, the diff is two set differences. For example, stored
            // {1,2,3} and requested {2,4} give removals {1,3} and additions {4}. Except also
            // removes duplicate codes.
            if (tabRotinasAutomaticasIntegracaoRemessasRetornos.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas != null)
            {
                var listaCodEmpresas = tabRotinasAutomaticasIntegracaoRemessasRetornos.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas.Select(x => x.CodEmpresas).ToList();

                empresasRemover = listaCodEmpresas.Except(codEmpresas).ToList();

                empresasParaSeremAdicionadas = codEmpresas.Except(listaCodEmpresas).ToList();
            }
            else
            {
                // With no collection, the requested list is used as is, so each code in it,
                // including repeats, produces a new link.
                empresasParaSeremAdicionadas = codEmpresas;
            }

            if (empresasRemover.Count > 0)
            {
                // Only links owned by this configuration's Cod whose company code is in the
                // removal set are picked; ToList materializes them before the loop removes them
                // from the context.
                var empresasParaSeremRemovidas =
                    tabRotinasAutomaticasIntegracaoRemessasRetornos.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas
                        .Where(x =>
                            x.CodRotinasAutomaticasIntegracaoRemessasRetornos == tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod && empresasRemover.Contains(x.CodEmpresas)).ToList();

                foreach (var tabRotinasAutomaticasIntegracaoRemessasRetornosEmpresas in empresasParaSeremRemovidas)
                {
                    _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas.Remove(tabRotinasAutomaticasIntegracaoRemessasRetornosEmpresas);
                }
            }

            if (tabRotinasAutomaticasIntegracaoRemessasRetornos.TipoIntegracao != RotinasAutomaticasTipoIntegracao.Retorno)
            {
                foreach (var codEmpresa in empresasParaSeremAdicionadas)
                {
                    var empresa = new TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas();

                    // FirstOrDefault leaves TAB_Empresas null when no company has this code;
                    // validation of that case is left to the entity validation.
                    empresa.TAB_Empresas = _db.TAB_Empresas.Where(x => x.Cod == codEmpresa).FirstOrDefault();

                    // Setting the navigation property, instead of a key, lets a new parent with
                    // Cod 0 receive its generated key when saved.
                    empresa.TAB_RotinasAutomaticasIntegracaoRemessasRetornos = tabRotinasAutomaticasIntegracaoRemessasRetornos;

                    _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornosEmpresas.Add(empresa);
                }
            }
        }

        /// <summary>
        /// Reconciles bank links the same way as companies, but additions do not depend on the
        /// integration type, and each new link is validated before it is added.
        /// </summary>
        private void GravarBancos(TAB_RotinasAutomaticasIntegracaoRemessasRetornos tabRotinasAutomaticasIntegracaoRemessasRetornos,
                                           List<int> codBancos)
        {
            var bancosRemover = new List<int>();

            var bancosParaSeremAdicionados = new List<int>();

            bool existeBancoSantander = false;

            // An empty collection skips the diff, and every requested code is added; with stored
            // {5} and requested {5,7}, only 7 is added and nothing is removed.
            if (tabRotinasAutomaticasIntegracaoRemessasRetornos.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos.Count > 0)
            {

                var listaCodbancos = tabRotinasAutomaticasIntegracaoRemessasRetornos.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos.Select(x => x.CodBancos).ToList();

                bancosRemover = listaCodbancos.Except(codBancos).ToList();

                bancosParaSeremAdicionados = codBancos.Except(listaCodbancos).ToList();
            }
            else
            {
                bancosParaSeremAdicionados = codBancos;
            }

            if (bancosRemover.Count > 0)
            {
                var bancosParaSeremRemovidos =
                    tabRotinasAutomaticasIntegracaoRemessasRetornos.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos
                        .Where(x =>
                            x.CodRotinasAutomaticasIntegracaoRemessasRetornos == tabRotinasAutomaticasIntegracaoRemessasRetornos.Cod && bancosRemover.Contains(x.CodBancos)).ToList();

                foreach (var tabRotinasAutomaticasIntegracaoRemessasRetornosBanco in bancosParaSeremRemovidos)
                {
                    _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos.Remove(tabRotinasAutomaticasIntegracaoRemessasRetornosBanco);
                }
            }

            // The flag is true only for a Retorno integration that also settles titles. It is
            // computed from the values just copied in Gravar and passed to each new bank's
            // validation.
            existeBancoSantander = tabRotinasAutomaticasIntegracaoRemessasRetornos.TipoIntegracao == RotinasAutomaticasTipoIntegracao.Retorno && tabRotinasAutomaticasIntegracaoRemessasRetornos.FazerBaixaLiquidacaoTitulos;

            foreach (var codBanco in bancosParaSeremAdicionados)
            {
                var banco = new TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos();

                // An unknown bank code leaves TAB_Bancos null before validation runs.
                banco.TAB_Bancos = _db.TAB_Bancos.Where(x => x.Cod == codBanco).FirstOrDefault();

                banco.TAB_RotinasAutomaticasIntegracaoRemessasRetornos = tabRotinasAutomaticasIntegracaoRemessasRetornos;

                // A failing bank validation throws out of Gravar before the parent is validated or
                // saved, and rows already queued stay pending in the context.
                banco.Validar(TipoDeValidacao.Inclusao, _db, existeBancoSantander);

                _db.TAB_RotinasAutomaticasIntegracaoRemessasRetornosBancos.Add(banco);
            }
        }
        #endregion
        #endregion
    }
}
