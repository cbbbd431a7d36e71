// The variants of the selected products as the store receives them: a grade product's grade types
// (those the selection names, or all of its grade when it names none), a product without grade as
// one variant (grade type 0), each with its link to the store and the stock of the store's
// companies.
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos
{
    public class ConsultaProdutosVariantesIntegrar
    {
        private DataBaseEntities _db;
        private int _codEcommerce;

        public ConsultaProdutosVariantesIntegrar(int codEcommerce, DataBaseEntities db = null)
        {
            _codEcommerce = codEcommerce;
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// When deleting, only the variants linked to the store come (there is nothing to delete
        /// on the store for the others).
        /// </summary>
        public List<MV_ProdutosVarianteIntegrar> CarregarDados(List<FiltrosProdutosIntegrar> produtos, bool excluir)
        {
            int codECommerce = _codEcommerce;
            List<int> codigos = produtos.Select(x => x.Cod).Distinct().ToList();
            var estoque = new EstoqueDisponivelECommerce(new PesquisarECommerce(_db).Pesquisar(_codEcommerce), true, _db).Query();

            var variantes = (from p in _db.TAB_Produtos
                             from g in _db.TAB_ProdutosGrade.Where(x => x.Cod == p.CodProdutosGrade).DefaultIfEmpty()
                             from gt in _db.TAB_ProdutosGradeTipo.Where(x => x.CodProdutosGrade == p.CodProdutosGrade && p.ControlarGrade == 1).DefaultIfEmpty()
                             from pe in _db.TAB_ProdutosECommerce.Where(x => x.CodProdutos == p.Cod && x.CodECommerce == codECommerce).DefaultIfEmpty()
                             from v in _db.TAB_ProdutosECommerceVariantes.Where(x => x.CodProdutosECommerce == pe.Cod && (x.CodProdutosGradeTipo ?? 0) == (gt == null ? 0 : gt.Cod)).DefaultIfEmpty()
                             where codigos.Contains(p.Cod)
                             select new MV_ProdutosVarianteIntegrar
                             {
                                 CodProdutos = p.Cod,
                                 CodProdutosGradeTipo = gt == null ? 0 : gt.Cod,
                                 DescricaoGrade = g.Descricao,
                                 DescricaoLinhaGrade = g.DescricaoLinha,
                                 DescricaoColunaGrade = g.DescricaoColuna,
                                 Linha = gt.Linha,
                                 Coluna = gt.Coluna,
                                 Estoque = (decimal?)estoque.Where(e => e.CodProdutos == p.Cod && (gt == null || e.LoteGrade == gt.Cod.ToString())).Sum(e => e.Saldo) ?? 0,
                                 CodigoBarra = _db.TAB_ProdutosCodigoBarra.Where(x => x.CodProdutos == p.Cod && x.CodProdutosGradeTipo == (gt == null ? (int?)null : gt.Cod)).Select(x => x.CodigoBarra).FirstOrDefault(),
                                 CodProdutosEcommerceVariantes = v == null ? 0 : v.Cod,
                                 CodigoVarianteIntegracao = v == null ? (gt == null ? pe.CodigoVarianteIntegracao : null) : v.CodigoVarianteIntegracao
                             }).ToList();

            // A grade product's variants are those the selection names, unless it names only the
            // whole product (grade type 0 or none).
            variantes = variantes.Where(x => x.CodProdutosGradeTipo == 0
                                          || !produtos.Any(f => f.Cod == x.CodProdutos && f.CodProdutoGradeTipo > 0)
                                          || produtos.Any(f => f.Cod == x.CodProdutos && f.CodProdutoGradeTipo == x.CodProdutosGradeTipo)).ToList();

            if (excluir)
                variantes = variantes.Where(x => x.CodProdutosEcommerceVariantes > 0 || !string.IsNullOrEmpty(x.CodigoVarianteIntegracao)).ToList();

            return variantes;
        }
    }
}
