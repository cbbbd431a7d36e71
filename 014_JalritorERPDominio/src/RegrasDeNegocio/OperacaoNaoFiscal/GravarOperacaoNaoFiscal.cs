/*
 * Writes a MV_OperacaoNaoFiscal to a paf_TAB_OperacoesNaoFiscais entity. For edits the entity is
 * found by Cod; otherwise a new one is created. The entity is validated first. Each payment entry
 * then goes to GravarComprovantePagamento with the same context and persisteEntidade set to false.
 * Parent and children stay queued until this method's own SaveChanges, which runs when
 * persisteEntidade is true and commits them all in one call.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.OperacaoNaoFiscal.ComprovantesPagamentos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.OperacaoNaoFiscal.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.OperacaoNaoFiscal
{
    public class GravarOperacaoNaoFiscal
    {
        private DataBaseEntities db;

        public GravarOperacaoNaoFiscal(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// Returns the tracked entity, saved or not. An edit with an unknown Cod throws
        /// RegraDeNegocioException before anything is queued.
        /// </summary>
        public paf_TAB_OperacoesNaoFiscais Gravar(MV_OperacaoNaoFiscal operacaoNaoFiscal, bool persisteEntidade)
        {
            try
            {
                paf_TAB_OperacoesNaoFiscais tab_OperacoesNaoFiscais = new paf_TAB_OperacoesNaoFiscais();
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.CriacaoSemVerificarNulos;

                if (operacaoNaoFiscal.Editar)
                {
                    tab_OperacoesNaoFiscais = db.paf_TAB_OperacoesNaoFiscais.Find(operacaoNaoFiscal.Cod);
                    if (tab_OperacoesNaoFiscais == null)
                        throw new RegraDeNegocioException("Operação Não Fiscal não foi encontrada, não foi possível realizar a atualização.");

                    tipoDeValidacao = TipoDeValidacao.EdicaoSemVerificarNulos;
                }

                tab_OperacoesNaoFiscais.CodECF = operacaoNaoFiscal.CodECF;
                tab_OperacoesNaoFiscais.CodECFTipoDocumento = operacaoNaoFiscal.CodECFTipoDocumento;
                tab_OperacoesNaoFiscais.DataFinalImpressao = operacaoNaoFiscal.DataFinalImpressao;
                tab_OperacoesNaoFiscais.HoraFinalImpressao = operacaoNaoFiscal.HoraFinalImpressao;
                tab_OperacoesNaoFiscais.ContadorOrdemOperacao = operacaoNaoFiscal.ContadorOrdemOperacao;
                tab_OperacoesNaoFiscais.ContadorGeralOperacaoNaoFiscal = operacaoNaoFiscal.ContadorGeralOperacaoNaoFiscal;
                tab_OperacoesNaoFiscais.ContadorGeralRelatorioGerencial = operacaoNaoFiscal.ContadorGeralRelatorioGerencial;
                tab_OperacoesNaoFiscais.ContadorComprovanteCreditoDebito = operacaoNaoFiscal.ContadorComprovanteCreditoDebito;

                // The parent is validated before any child is handled, so a rejected operation
                // leaves no entry queued by this call.
                tab_OperacoesNaoFiscais.Validar(tipoDeValidacao, db);

                // Sharing db keeps the children in the same unit of work, and passing false defers
                // their save to the end of this method.
                foreach (var comprovantePagamento in operacaoNaoFiscal.ComprovantesPagamentos)
                    new GravarComprovantePagamento(db).Gravar(comprovantePagamento, tab_OperacoesNaoFiscais, false);

                if (operacaoNaoFiscal.Editar)
                    db.Entry(tab_OperacoesNaoFiscais).State = System.Data.Entity.EntityState.Modified;
                else
                    db.paf_TAB_OperacoesNaoFiscais.Add(tab_OperacoesNaoFiscais);

                // With false, the caller must call SaveChanges on this same context, or nothing is
                // written.
                if (persisteEntidade)
                    db.SaveChanges();

                return tab_OperacoesNaoFiscais;

            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors from this method or from a child's Gravar are rewrapped
                // with the same message.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

    }
}
