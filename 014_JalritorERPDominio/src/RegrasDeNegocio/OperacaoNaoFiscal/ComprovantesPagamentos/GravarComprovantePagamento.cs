/*
 * Copies a MV_ComprovantePagamento onto a paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos
 * entity. The entity is new, or, when Editar is set, it is the row that Find locates by Cod. The
 * code then links the entity to the given parent operation, runs Validar and registers it with the
 * context as added or modified. SaveChanges runs only when persisteEntidade is true. This lets
 * GravarOperacaoNaoFiscal queue several of these entities and commit them together with their
 * parent in one call.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.OperacaoNaoFiscal.ComprovantesPagamentos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelPAF;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.OperacaoNaoFiscal.ComprovantesPagamentos
{
    public class GravarComprovantePagamento
    {
        private DataBaseEntities db;

        public GravarComprovantePagamento(DataBaseEntities db = null)
        {
            if (db == null)
                this.db = new DataBaseEntities();
            else
                this.db = db;
        }

        /// <summary>
        /// Throws RegraDeNegocioException when an edit names a Cod that Find cannot locate. It
        /// returns the tracked entity whether or not it was saved.
        /// </summary>
        public paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos Gravar(MV_ComprovantePagamento comprovantePagamento, paf_TAB_OperacoesNaoFiscais tab_OperacoesNaoFiscais ,bool persisteEntidade)
        {
            try
            {
                paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos tab_OperacoesNaoFiscaisComprovantesPagamentos = new paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos();
                // Creation is the default; only the edit path switches to EdicaoSemVerificarNulos.
                TipoDeValidacao tipoDeValidacao = TipoDeValidacao.CriacaoSemVerificarNulos;

                if (comprovantePagamento.Editar)
                {
                    tab_OperacoesNaoFiscaisComprovantesPagamentos = db.paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos.Find(comprovantePagamento.Cod);
                    if (tab_OperacoesNaoFiscaisComprovantesPagamentos == null)
                        throw new RegraDeNegocioException("Comprovante de Pagamento não foi encontrado, não foi possível realizar a atualização.");

                    tipoDeValidacao = TipoDeValidacao.EdicaoSemVerificarNulos;
                }

                // The navigation property links the entity to its parent, so the context can
                // relate both even while the parent is still unsaved.
                tab_OperacoesNaoFiscaisComprovantesPagamentos.TAB_OperacoesNaoFiscais = tab_OperacoesNaoFiscais;
                tab_OperacoesNaoFiscaisComprovantesPagamentos.CodOperacaoNaoFiscal = comprovantePagamento.CodOperacaoNaoFiscal;
                tab_OperacoesNaoFiscaisComprovantesPagamentos.Valor = comprovantePagamento.Valor;
                tab_OperacoesNaoFiscaisComprovantesPagamentos.FormaPagamento = comprovantePagamento.FormaPagamento;
                tab_OperacoesNaoFiscaisComprovantesPagamentos.Validar(tipoDeValidacao, db);

                // Marking the entity Modified makes the context write every column on save; new
                // entities are added instead.
                if (comprovantePagamento.Editar)
                    db.Entry(tab_OperacoesNaoFiscaisComprovantesPagamentos).State = System.Data.Entity.EntityState.Modified;
                else
                    db.paf_TAB_OperacoesNaoFiscaisComprovantesPagamentos.Add(tab_OperacoesNaoFiscaisComprovantesPagamentos);

                if (persisteEntidade)
                    db.SaveChanges();

                return tab_OperacoesNaoFiscaisComprovantesPagamentos;

            }
            catch (RegraDeNegocioException ex)
            {
                // Only RegraDeNegocioException is caught. It is rethrown wrapped with the same
                // message, and other exceptions pass through untouched.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
