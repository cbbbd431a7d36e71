/*
 * Inserts or updates product change records through a shared context, and logs a product's old
 * description as a dated period when that description changes. GravarAlteracaoDescricaoPorProduto
 * compares the stored and new descriptions, dates the period from the newest earlier record, and
 * hands the record to Gravar, which picks insert or update and runs entity validation.
 * Business-rule exceptions are rethrown wrapped, keeping the original as the inner exception.
 */
using System;
using System.Linq;
using System.Data.Entity;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Alteracoes.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Alteracoes
{
    /// <summary>
    /// Classe responsável para gravar dados da tabela TAB_ProdutosAlteracoes - Alterações Produto
    /// </summary>
    public sealed class GravarProdutoAlteracoes
    {
        private readonly DataBaseEntities _db;

        /// <summary>
        /// Passing the caller's context lets these records save in the same SaveChanges as its
        /// other changes.
        /// </summary>
        public GravarProdutoAlteracoes(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Método responsável para gravar dados da tabela TAB_ProdutosAlteracoes - Alterações Produto
        /// </summary>
        /// <param name="mvProdutosAlteracoes">MVProdutosAlteracoes</param>
        /// <param name="persisteEntidade">Bool.</param>
        /// <returns>TAB_ProdutosAlteracoes</returns>
        public TAB_ProdutosAlteracoes Gravar(MV_ProdutosAlteracoes mvProdutosAlteracoes, bool persisteEntidade)
        {
            try
            {
                var tipoValidacao = TipoDeValidacao.I;
                var tabProdutosAlteracoes = new TAB_ProdutosAlteracoes();

                // Cod 0 always inserts; Cod 5 found becomes an update, while Cod 5 not found falls
                // back to a new entity and stays an insert.
                if (mvProdutosAlteracoes.Cod > 0)
                {
                    tabProdutosAlteracoes = _db.TAB_ProdutosAlteracoes.Find(mvProdutosAlteracoes.Cod);
                    
                    if (tabProdutosAlteracoes == null)
                        tabProdutosAlteracoes = new TAB_ProdutosAlteracoes();
                    else
                        tipoValidacao = TipoDeValidacao.A;
                }
                
                tabProdutosAlteracoes.Cod = mvProdutosAlteracoes.Cod;
                tabProdutosAlteracoes.DescricaoAnterior = mvProdutosAlteracoes.DescricaoAnterior;
                tabProdutosAlteracoes.CodProdutos = mvProdutosAlteracoes.CodProdutos;
                tabProdutosAlteracoes.DataInicial = mvProdutosAlteracoes.DataInicial;
                tabProdutosAlteracoes.DataFinal = mvProdutosAlteracoes.DataFinal;
                tabProdutosAlteracoes.DataSped = mvProdutosAlteracoes.DataSped;
                
                tabProdutosAlteracoes.Validar(tipoValidacao, _db);
                
                // An update marks the whole entity modified, so every column is written from the
                // values copied above.
                if (tipoValidacao == TipoDeValidacao.A)
                    _db.Entry(tabProdutosAlteracoes).State = System.Data.Entity.EntityState.Modified;
                else
                    _db.TAB_ProdutosAlteracoes.Add(tabProdutosAlteracoes);
                
                // With false the record is only staged in the context and the caller must save it.
                if (persisteEntidade)
                    _db.SaveChanges();

                return tabProdutosAlteracoes;
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

        /// <summary>
        /// Grava as alterações de descrição por produto
        /// </summary>
        /// <param name="codProdutos">int</param>
        /// <param name="descricaoAtualProduto">string</param>
        /// <param name="persisteEntidade">bool</param>
        public void GravarAlteracaoDescricaoPorProduto(int codProdutos, string descricaoAtualProduto, bool persisteEntidade = false)
        {
            try
            {
                var produto = _db.TAB_Produtos.AsNoTracking().FirstOrDefault(f => f.Cod == codProdutos);

                // Trimmed compare: stored "Adubo " against new "Adubo" counts as no change, so
                // nothing is logged; a missing product also logs nothing.
                if (produto == null || produto.Descricao.Trim().Equals(descricaoAtualProduto.Trim()))
                    return;

                var mvProdutosAlteracoes = new MV_ProdutosAlteracoes
                {
                    CodProdutos = codProdutos,
                    DescricaoAnterior = produto.Descricao,
                    DataFinal = DateTime.Now
                };

                var buscaUltimaAlteracaoProduto = this.BuscaUltimaAlteracaoProduto(codProdutos);
                // The period starts where the newest previous record ended, else at the product's
                // DataCadastro, else on 1 January 2000, and ends now; Cod stays 0, so Gravar
                // inserts.
                mvProdutosAlteracoes.DataInicial = buscaUltimaAlteracaoProduto != null ? buscaUltimaAlteracaoProduto.DataFinal : produto?.DataCadastro ?? new DateTime(2000, 1, 1);

                var tabProdutosAlteracoes = this.Gravar(mvProdutosAlteracoes, persisteEntidade);
                
                if (persisteEntidade)
                    _db.SaveChanges();
            }
            catch (RegraDeNegocioException ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex);
            }   
        }

        /// <summary>
        /// Realiza a busca da última alteração do produto
        /// </summary>
        /// <param name="codProduto">int</param>
        /// <returns>TAB_ProdutosAlteracoes</returns>
        private TAB_ProdutosAlteracoes BuscaUltimaAlteracaoProduto(int codProduto)
        {
            // The highest Cod is taken as the latest change; it is read without tracking, so the
            // result is not attached to the context.
            return _db.TAB_ProdutosAlteracoes.Where(x => x.CodProdutos == codProduto).OrderByDescending(x => x.Cod).AsNoTracking().FirstOrDefault();
        }
    }
}
