/*
 * Inserts or updates one advance-payment setting from the screen model. A positive Cod loads the
 * existing row and fails with RegraDeNegocioException if it is gone; otherwise a new entity is
 * created. The model's fields are copied onto the entity, which is then validated as INCLUI or
 * ALTERA. Only after validation is the entity added or marked modified, with saving optional
 * through persisteEntidade.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Adiantamentos.Configuracoes.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Adiantamentos.Configuracoes
{
    public class GravarConfiguracoes
    {
        private DataBaseEntities _db;

        public GravarConfiguracoes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        public void Gravar(MV_AdiantamentosConfiguracoes adiantamentosConfiguracoes, bool persisteEntidade = true)
        {
            TAB_FinanceiroAdiantamentosConfiguracoes _adiantamentosConfiguracoes;

            var tipoValidacao = TipoDeValidacao.INCLUI;

            // Cod above zero selects the update path; zero or negative selects insert, so new
            // models must leave Cod unset.
            if (adiantamentosConfiguracoes.Cod > 0)
            {
                tipoValidacao = TipoDeValidacao.ALTERA;
                _adiantamentosConfiguracoes = _db.TAB_FinanceiroAdiantamentosConfiguracoes.Find(adiantamentosConfiguracoes.Cod);

                if (_adiantamentosConfiguracoes == null)
                    throw new RegraDeNegocioException("Configuração de adiantamento não foi encontrada, não foi possível realizar a atualização. Realize a pesquisa novamente.");
            }
            else
            {
                _adiantamentosConfiguracoes = new TAB_FinanceiroAdiantamentosConfiguracoes();
            }

            // The model's FormaPagamento maps to the entity's CodFormasPagamento; the other fields
            // copy across by matching names.
            _adiantamentosConfiguracoes.TipoOperacao = adiantamentosConfiguracoes.TipoOperacao;
            _adiantamentosConfiguracoes.DiasAteVencimento = adiantamentosConfiguracoes.DiasAteVencimento;
            _adiantamentosConfiguracoes.TipoPedido = adiantamentosConfiguracoes.TipoPedido;
            _adiantamentosConfiguracoes.TipoOperacao = adiantamentosConfiguracoes.TipoOperacao;
            _adiantamentosConfiguracoes.CodFormasPagamento = adiantamentosConfiguracoes.FormaPagamento;
            _adiantamentosConfiguracoes.CodFinanceiroTitulosSituacao = adiantamentosConfiguracoes.CodFinanceiroTitulosSituacao;
            _adiantamentosConfiguracoes.CodFinanceiroTipoDocumentos = adiantamentosConfiguracoes.CodFinanceiroTipoDocumentos;
            _adiantamentosConfiguracoes.CodFinanceiroTipoDocumentosFormaPagamento = adiantamentosConfiguracoes.CodFinanceiroTipoDocumentosFormaPagamento;
            _adiantamentosConfiguracoes.CodCentrosCusto = adiantamentosConfiguracoes.CodCentrosCusto;
            _adiantamentosConfiguracoes.CodSubCentrosCusto = adiantamentosConfiguracoes.CodSubCentrosCusto;

            // Validation runs before Add, so a new entity that fails validation is never placed in
            // the context.
            _adiantamentosConfiguracoes.Validar(tipoValidacao, _db);

            // Marking the found entity Modified makes the save update every mapped column, not
            // only the ones whose values changed.
            if (adiantamentosConfiguracoes.Cod > 0)
                _db.Entry(_adiantamentosConfiguracoes).State = EntityState.Modified;
            else
                _db.TAB_FinanceiroAdiantamentosConfiguracoes.Add(_adiantamentosConfiguracoes);

            // Leaving persisteEntidade false defers the insert or update to whoever shares this
            // context and later calls SaveChanges.
            if (persisteEntidade)
                _db.SaveChanges();
        }
    }
}
