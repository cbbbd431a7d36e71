// The selected products as the store receives them, with their link to the store, the store's prices
// and the stock of the store's companies; and the completion of a selection with the variants
// already on the store.
using System.Collections.Generic;
using System.Linq;
using Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Produtos
{
    /// <summary>
    /// Reads the selected products of the store _ecommerce with the data the store receives.
    /// VerificaProdutosExcluir only appends entries whose codes are already in the list. So running
    /// it before Consultar leaves Consultar's page of codes unchanged.
    /// </summary>
    public class ConsultaProdutosIntegrar
    {
        /// <summary>
        /// Context for every query here. EstoqueDisponivelECommerce gets the same context, so its
        /// stock query can be composed into the main query.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Supplies the store code, the store's company and its two price types. Every query
        /// filters by these.
        /// </summary>
        private TAB_ECommerce _ecommerce;

        /// <summary>
        /// A null db creates a new context. Passing the caller's context keeps these reads on the
        /// caller's connection and its tracked changes.
        /// </summary>
        public ConsultaProdutosIntegrar(TAB_ECommerce ecommerce, DataBaseEntities db = null)
        {
            _ecommerce = ecommerce;
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// The distinct products of the selection, by code, from inicio on; quantidade 0 takes them
        /// all. The price is the store's price type, the promotion price its promotion type, both of
        /// the store's company.
        /// </summary>
        public List<MV_ProdutosIntegrar> Consultar(List<FiltrosProdutosIntegrar> produtos, int inicio, int quantidade)
        {
            // Only codes count here, so grade types are ignored. Example: codes [5,3,5,9], inicio
            // 1, quantidade 1 give distinct ordered [3,5,9], then skip 1 gives [5,9], then take 1
            // gives [5]. An empty selection yields an empty result.
            IEnumerable<int> selecao = produtos.Select(x => x.Cod).Distinct().OrderBy(x => x).Skip(inicio);
            if (quantidade > 0)
                selecao = selecao.Take(quantidade);
            // Materialized once so the queries below match against a fixed list of codes through
            // Contains.
            List<int> codigos = selecao.ToList();

            // Copied into locals so the queries capture plain values rather than members of the
            // entity.
            int codECommerce = _ecommerce.Cod;
            int codEmpresas = _ecommerce.CodEmpresas;
            int? codPreco = _ecommerce.CodProdutosPrecosTiposPreco;
            int? codPrecoPromocao = _ecommerce.CodProdutosPrecosTiposPrecoPromocao;
            // Not enumerated here; it is summed per product inside the select below.
            var estoque = new EstoqueDisponivelECommerce(_ecommerce, false, _db).Query();

            // Both joins are left joins. A product with no link to this store gets null for every
            // pe field and 0 for CodProdutosEcommerce. A product with no brand gets a null Marca.
            var lista = (from p in _db.TAB_Produtos
                         from pe in _db.TAB_ProdutosECommerce.Where(x => x.CodProdutos == p.Cod && x.CodECommerce == codECommerce).DefaultIfEmpty()
                         from marca in _db.TAB_ProdutosMarcas.Where(x => x.Cod == p.CodProdutosMarcas).DefaultIfEmpty()
                         where codigos.Contains(p.Cod)
                         select new MV_ProdutosIntegrar
                         {
                             // Sums over no rows come back null and fall to 0. So a product
                             // without stock, or without a price of the store's type for its
                             // company, gets 0. Peso prefers PesoBruto, then Peso. The bar code is
                             // the first one with no grade type. QuantidadeVariantes counts the
                             // grade types of the product's grade only when ControlarGrade is 1.
                             Cod = p.Cod,
                             CodProdutosGrupos = p.CodProdutosGrupos ?? 0,
                             Nome = p.Descricao,
                             DescricaoEcommerce = pe.Descricao,
                             Referencia = p.Referencia,
                             Texto = p.Texto,
                             TextoProdutosECommerce = pe.Texto,
                             PalavrasChaves = pe.PalavrasChaves,
                             UrlVideoProdutosECommerce = pe.UrlVideo,
                             Ativo = p.Ativo ?? false,
                             Disponivel = (decimal?)estoque.Where(e => e.CodProdutos == p.Cod).Sum(e => e.Saldo) ?? 0,
                             QuantidadeProdutosEmbalagem = p.QuantidadeProdutosEmbalagem,
                             Preco = _db.TAB_ProdutosPrecos.Where(x => x.CodProdutos == p.Cod && x.CodEmpresas == codEmpresas && x.CodProdutosPrecosTipos == codPreco).Sum(x => x.Preco) ?? 0,
                             PrecoPromocao = _db.TAB_ProdutosPrecos.Where(x => x.CodProdutos == p.Cod && x.CodEmpresas == codEmpresas && x.CodProdutosPrecosTipos == codPrecoPromocao).Sum(x => x.Preco) ?? 0,
                             CodigoBarra = _db.TAB_ProdutosCodigoBarra.Where(x => x.CodProdutos == p.Cod && x.CodProdutosGradeTipo == null).Select(x => x.CodigoBarra).FirstOrDefault(),
                             Peso = p.PesoBruto ?? p.Peso ?? 0,
                             Largura = p.Largura ?? 0,
                             Altura = p.Altura ?? 0,
                             Comprimento = p.Comprimento ?? 0,
                             CodProdutosEcommerce = pe == null ? 0 : pe.Cod,
                             CodigoProdutoIntegracao = pe.CodigoProdutoIntegracao,
                             QuantidadeVariantes = p.ControlarGrade == 1 ? _db.TAB_ProdutosGradeTipo.Count(x => x.CodProdutosGrade == p.CodProdutosGrade) : 0,
                             Marca = marca.Descricao,
                             CodigoCategoriasIntegracao = pe.CodigoCategoriasIntegracao,
                             CodigoCategoriasIntegracaoAdicionais = pe.CodigoCategoriasIntegracaoAdicionais,
                             TipoAnuncioIntegracao = pe.TipoAnuncioIntegracao,
                             JsonAtributosCategoria = pe.JsonAtributosCategoria,
                             StatusAnuncioIntegracao = pe.StatusAnuncioIntegracao,
                             SiglaUnidadeMedida = p.UnidadeVenda,
                             DescricaoUnidadeMedida = p.UnidadeVenda,
                             NCM = p.NCM,
                             CEST = p.CEST,
                             Modelo = pe.Modelo,
                             ItensInclusos = pe.ItensInclusos,
                             TipoGarantia = pe.TipoGarantia,
                             TipoGarantiaPeriodo = pe.TipoGarantiaPeriodo,
                             TempoGarantia = pe.TempoGarantia,
                             IntegrarApenasCatalogos = pe.IntegrarApenasCatalogos
                         }).ToList();

            // The prices of the store's own price tables, by their code on the store
            var precos = (from tipo in _db.TAB_ECommerceProdutosPrecosTipos
                          join preco in _db.TAB_ProdutosPrecos on tipo.CodProdutosPrecosTipos equals preco.CodProdutosPrecosTipos
                          where tipo.CodECommerce == codECommerce && preco.CodEmpresas == codEmpresas && codigos.Contains(preco.CodProdutos)
                          select new { preco.CodProdutos, tipo.IntegracaoID, preco.Preco }).ToList();

            // Matched in memory against the single price query above. A product with no price in
            // the store's tables keeps an empty list, and a null price becomes 0.
            foreach (var produto in lista)
                produto.ProdutosPrecos = precos.Where(x => x.CodProdutos == produto.Cod)
                                               .Select(x => new MV_ProdutosPrecosIntegrar { IntegracaoID = x.IntegracaoID, Preco = x.Preco ?? 0 }).ToList();

            // The query has no OrderBy, so the list is not guaranteed to follow the code order
            // used for paging.
            return lista;
        }

        /// <summary>
        /// Adds to the selection the variants of its products that are linked to the store and not
        /// selected, so the store receives the whole product and drops none of them.
        /// </summary>
        public void VerificaProdutosExcluir(ref List<FiltrosProdutosIntegrar> produtos)
        {
            // The selection is changed in place; entries are only added, never removed.
            int codECommerce = _ecommerce.Cod;
            // Codes of every entry, whole products and variants alike.
            List<int> codigos = produtos.Select(x => x.Cod).Distinct().ToList();

            // Only variant links with a grade type above 0 count, so the link of a product without
            // grade is never added. Distinct drops repeated pairs.
            var vinculadas = (from v in _db.TAB_ProdutosECommerceVariantes
                              join pe in _db.TAB_ProdutosECommerce on v.CodProdutosECommerce equals pe.Cod
                              where pe.CodECommerce == codECommerce && codigos.Contains(pe.CodProdutos) && v.CodProdutosGradeTipo > 0
                              select new { pe.CodProdutos, v.CodProdutosGradeTipo }).Distinct().ToList();

            // Example: the selection holds {7, grade 2}, and the store holds variants 2 and 3 of
            // product 7, so {7, 3} is added. A whole-product entry {7, null} matches neither, so
            // both variants are added.
            foreach (var variante in vinculadas)
                if (!produtos.Any(x => x.Cod == variante.CodProdutos && x.CodProdutoGradeTipo == variante.CodProdutosGradeTipo))
                    produtos.Add(new FiltrosProdutosIntegrar { Cod = variante.CodProdutos, CodProdutoGradeTipo = variante.CodProdutosGradeTipo });
        }
    }
}
