/*
 * Inserts or updates one state integration row of an agrochemical product through a shared or new
 * context. GravarProdutoAgrotoxico calls it with persistence off when a new product is inserted,
 * so these rows join that caller's SaveChanges.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.IntegracoesEstaduais.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Data.Entity;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.IntegracoesEstaduais
{
    public class GravarProdutosIntegracoes
    {
        private DataBaseEntities _db;

        public GravarProdutosIntegracoes(DataBaseEntities db = null)
        {
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;
        }

        /// <summary>
        /// Unlike the product save, a positive Cod that matches no row is an error, not an insert;
        /// Cod 0 or below always inserts.
        /// </summary>
        public TAB_ProdutosAgrotoxicosIntegracoes Gravar(ProdutosIntegracoes produtoIntegracoes, bool PersisteEntidade)
        {
            try
            {
                var TipoValidacao = TipoDeValidacao.Insert;
                var tabProdutosAgrotoxicosIntegracoes = new TAB_ProdutosAgrotoxicosIntegracoes();
                if (produtoIntegracoes.Cod > 0)
                {
                    tabProdutosAgrotoxicosIntegracoes = _db.TAB_ProdutosAgrotoxicosIntegracoes.Find(produtoIntegracoes.Cod);
                    if (tabProdutosAgrotoxicosIntegracoes == null)
                        throw new RegraDeNegocioException("Cadastro da Integração não foi encontrado, não foi possível realizar a atualização. Realize a pesquisa novamente.");

                    TipoValidacao = TipoDeValidacao.Update;
                }

                // A TAB_Produtos object takes precedence over CodProdutos. Linking through the
                // navigation lets EF fill the foreign key at save time, even for a product not yet
                // saved.
                if (produtoIntegracoes.TAB_Produtos != null)
                    tabProdutosAgrotoxicosIntegracoes.TAB_Produtos = produtoIntegracoes.TAB_Produtos;
                else
                    tabProdutosAgrotoxicosIntegracoes.CodProdutos = produtoIntegracoes.CodProdutos;

                tabProdutosAgrotoxicosIntegracoes.TipoIntegracao = produtoIntegracoes.TipoIntegracao;
                tabProdutosAgrotoxicosIntegracoes.CodigoIntegracao = produtoIntegracoes.CodigoIntegracao;
                tabProdutosAgrotoxicosIntegracoes.CodigoVolumeEmbalagem = produtoIntegracoes.CodigoVolumeEmbalagem;
                tabProdutosAgrotoxicosIntegracoes.DescricaoIntegracao = produtoIntegracoes.DescricaoIntegracao;
                tabProdutosAgrotoxicosIntegracoes.DescricaoVolumeEmbalagem = produtoIntegracoes.DescricaoVolumeEmbalagem;

                tabProdutosAgrotoxicosIntegracoes.Validar(TipoValidacao, _db);

                // An update marks the entire entity Modified, writing all columns; an insert adds
                // it to the set. Validation has already run, so a rejected insert is never added.
                if (TipoValidacao == TipoDeValidacao.Update)
                    _db.Entry(tabProdutosAgrotoxicosIntegracoes).State = EntityState.Modified;
                else
                    _db.TAB_ProdutosAgrotoxicosIntegracoes.Add(tabProdutosAgrotoxicosIntegracoes);

                if (PersisteEntidade)
                    _db.SaveChanges();

                return tabProdutosAgrotoxicosIntegracoes;
            }
            catch (RegraDeNegocioException ex)
            {
                // Business-rule errors are rethrown with the same message and the original as
                // inner exception; other exceptions propagate unchanged.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

    }
}
