// The local ad status of a product's link to a store, like the ads' own AlterarStatusAnuncioIntegracao,
// and the link itself.
using System.Data.Entity;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Produto.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosECommerce.Produto
{
    public class GravarProdutos
    {
        private DataBaseEntities _db;

        public GravarProdutos(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Sets only the local status of the product's link. Pass false to defer saving to the
        /// caller's shared context.
        /// </summary>
        public void AlterarStatusAnuncioIntegracao(int codProdutosECommerce, string status, bool persisteEntidade = true)
        {
            var produto = _db.TAB_ProdutosECommerce.Find(codProdutosECommerce);
            if (produto == null)
                throw new RegraDeNegocioException("Produto do e-commerce não encontrado!");

            produto.StatusAnuncioIntegracao = status;

            _db.Entry(produto).State = EntityState.Modified;

            if (persisteEntidade)
                _db.SaveChanges();
        }
        /// <summary>
        /// Editar false adds the link, true changes the link of Cod; every field is written as
        /// given. With persisteEntidade false the caller's SaveChanges writes it (the returned row
        /// can then be handed to its variants and images before it has a code).
        /// </summary>
        public TAB_ProdutosECommerce Gravar(MV_ProdutosECommerce mvProduto, bool persisteEntidade = true)
        {
            TAB_ProdutosECommerce produto;

            if (mvProduto.Editar)
            {
                produto = _db.TAB_ProdutosECommerce.Find(mvProduto.Cod);
                if (produto == null)
                    throw new RegraDeNegocioException("Produto do e-commerce não encontrado, não foi possível realizar a atualização.");
            }
            else
                produto = new TAB_ProdutosECommerce();

            produto.CodProdutos = mvProduto.CodProdutos;
            produto.CodECommerce = mvProduto.CodECommerce;
            produto.Descricao = mvProduto.Descricao;
            produto.Texto = mvProduto.Texto;
            produto.PalavrasChaves = mvProduto.PalavrasChaves;
            produto.UrlVideo = mvProduto.UrlVideo;
            produto.DataIntegracao = mvProduto.DataIntegracao;
            produto.ErroIntegracao = mvProduto.ErroIntegracao;
            produto.CodEcommerceCategorias = mvProduto.CodECommerceCategorias;
            produto.CodECommerceDestaquesPortal = mvProduto.CodECommerceDestaquesPortal;
            produto.CodigoProdutoIntegracao = mvProduto.CodigoProdutoIntegracao;
            produto.CodigoVarianteIntegracao = mvProduto.CodigoVarianteIntegracao;
            produto.CodigoCategoriasIntegracao = mvProduto.CodigoCategoriasIntegracao;
            produto.CodigoCategoriasIntegracaoAdicionais = mvProduto.CodigoCategoriasIntegracaoAdicionais;
            produto.StatusAnuncioIntegracao = mvProduto.StatusAnuncioIntegracao;
            produto.TipoAnuncioIntegracao = mvProduto.TipoAnuncioIntegracao;
            produto.JsonAtributosCategoria = mvProduto.JsonAtributosCategoria;
            produto.Modelo = mvProduto.Modelo;
            produto.ItensInclusos = mvProduto.ItensInclusos;
            produto.TipoGarantia = mvProduto.TipoGarantia;
            produto.TipoGarantiaPeriodo = mvProduto.TipoGarantiaPeriodo;
            produto.TempoGarantia = mvProduto.TempoGarantia;
            produto.IntegrarApenasCatalogos = mvProduto.integrarApenasCatalogos;

            if (mvProduto.Editar)
                _db.Entry(produto).State = EntityState.Modified;
            else
                _db.TAB_ProdutosECommerce.Add(produto);

            if (persisteEntidade)
                _db.SaveChanges();

            return produto;
        }
    }
}
