// The customer portal's product list and lot stock queries: the store's active products with the
// customer's prices, available stock and first image, narrowed by the request's filters; and a
// product's available stock per company and lot.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Http;
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ECommerce;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente
{
    public partial class ProdutosPortalClienteController : ApiController
    {
        /// <summary>
        /// Like the summary query: with registered categories a product needs its store link with
        /// a category, otherwise the product group is the category and a product shows when it is
        /// linked to the store or its group is one of the store's. Package mode divides the stock
        /// (rounded down) and multiplies the prices by the package size.
        /// </summary>
        private IQueryable<Produtos> GetQueryProdutos(DataBaseEntities db, ProdutosFiltros filtros)
        {
            // The store record supplies every setting below. Only its companies flagged
            // IntegrarEstoque == true are passed to the available-stock query, whose rows are
            // summed per product further down.
            TAB_ECommerce tabECommerce = new PesquisarECommerce(db).Pesquisar(filtros.CodECommerce);
            List<int> codEmpresasIntegrar = tabECommerce.TAB_ECommerceEmpresasEstoquePortal.Where(x => x.IntegrarEstoque == true).Select(x => x.CodEmpresas).ToList();
            var queryDisp = new EstoqueDisponivelECommerce(tabECommerce, false, db).Query(codEmpresasIntegrar);

            TAB_Clientes cliente = db.TAB_Clientes.Find(filtros.CodClientes);
            // The customer's own price type wins when the customer is found and has one above 0.
            // Otherwise the store's price type applies, for example when Find returns null or the
            // customer's type is 0.
            int? codPrecoTipo = cliente != null && cliente.CodProdutosPrecosTipos > 0 ? cliente.CodProdutosPrecosTipos : (int?)tabECommerce.CodProdutosPrecosTiposPreco;
            int? codPrecoTipoPromocao = tabECommerce.CodProdutosPrecosTiposPrecoPromocao;
            int codECommerce = tabECommerce.Cod;
            // Settings are copied to locals so the LINQ query captures plain values rather than
            // navigating the store entity inside the SQL.
            bool cadastrarCategorias = tabECommerce.OrigemCategorias.GetValueOrDefault() == OrigemCategorias.CadastrarCategorias;
            bool concatenarReferencia = ((bool?)tabECommerce.ConcatenarReferenciaDescricaoProdutos).Bool();
            bool porEmbalagem = tabECommerce.UtilizarControleQuantidadeEmbalagemPedidoPortalCliente.Bool();
            // Left unexecuted, so its Contains below becomes a subquery of the same SQL rather
            // than a separate round trip.
            var gruposLoja = db.TAB_EcommerceCategorias.Where(ecc => ecc.CodECommerce == codECommerce).Select(ecc => ecc.CodProdutosGrupos);

            // Left join: pec is null for a product with no link to this store. In category mode
            // the null category comparison drops such products; otherwise they stay when their
            // group is one of the store's. embalagem is the package size only when package mode is
            // on and the size is above 0, else 1. The cast to decimal? lets Sum over no stock rows
            // give null, which becomes 0. Example: size 12, stock 30, price 5.00 gives stock 2 and
            // price 60.00.
            var query = from p in db.TAB_Produtos
                        from pec in db.TAB_ProdutosECommerce.Where(x => x.CodProdutos == p.Cod && x.CodECommerce == codECommerce).DefaultIfEmpty()
                        where p.Ativo == true
                           && (cadastrarCategorias ? pec.CodEcommerceCategorias != null : (pec != null || gruposLoja.Contains(p.CodProdutosGrupos)))
                        let embalagem = porEmbalagem && (p.QuantidadeProdutosEmbalagem ?? 0) > 0 ? (p.QuantidadeProdutosEmbalagem ?? 1) : 1
                        let saldo = (decimal?)queryDisp.Where(x => x.CodProdutos == p.Cod).Sum(x => x.Saldo) ?? 0
                        // The first image the product has in the store
                        let primeiraImagem = (from pi in db.TAB_ProdutosImagens
                                              join pie in db.TAB_ProdutosImagensECommerce on pi.Cod equals pie.CodProdutosImagens
                                              where pi.CodProdutos == p.Cod && pie.CodECommerce == codECommerce && pi.NomeArquivo != null && pi.NomeArquivo != ""
                                              select (int?)pi.Cod).Min()
                        select new Produtos()
                        {
                            // CodECommerceCategorias is the store category in category mode and
                            // the product group otherwise, which is what the category filter
                            // matches. Descricao becomes "Caneta - AZ1" for reference "AZ1" when
                            // concatenation is on. Prices sum every row of the chosen type, 0 when
                            // there are none. URLImagem is the file name of the lowest-code image
                            // with a non-empty name linked to the store, or null.
                            Cod = p.Cod,
                            CodECommerce = codECommerce,
                            CodECommerceCategorias = cadastrarCategorias ? pec.CodEcommerceCategorias : p.CodProdutosGrupos,
                            Descricao = (concatenarReferencia && p.Referencia != null && p.Referencia != string.Empty) ? p.Descricao + " - " + p.Referencia : p.Descricao,
                            DescricaoProdutoECommerce = pec.Descricao,
                            EstoqueDisponivel = embalagem == 1 ? saldo : Math.Floor(saldo / embalagem),
                            Preco = (db.TAB_ProdutosPrecos.Where(pre => pre.CodProdutos == p.Cod && pre.CodProdutosPrecosTipos == codPrecoTipo).Sum(pre => pre.Preco) ?? 0) * embalagem,
                            PrecoPromocao = (db.TAB_ProdutosPrecos.Where(pre => pre.CodProdutos == p.Cod && pre.CodProdutosPrecosTipos == codPrecoTipoPromocao).Sum(pre => pre.Preco) ?? 0) * embalagem,
                            URLImagem = db.TAB_ProdutosImagens.Where(pi => pi.Cod == primeiraImagem).Select(pi => pi.NomeArquivo).FirstOrDefault(),
                            QuantidadeProdutosEmbalagem = porEmbalagem ? (p.QuantidadeProdutosEmbalagem ?? 0) : 0,
                            UnidadeVendaEmbalagem = p.UnidadeVendaEmbalagem,
                            UnidadeVenda = p.UnidadeVenda,
                            CodProdutosDestaquesPortal = pec.CodECommerceDestaquesPortal,
                            ControlaGrade = (byte?)p.ControlarGrade
                        };

            // Each filter narrows the still-unexecuted query. Text matches the returned
            // description, which includes the reference when concatenated, or the store
            // description.
            if (!string.IsNullOrWhiteSpace(filtros.Produto))
                query = query.Where(x => x.Descricao.Contains(filtros.Produto) || x.DescricaoProdutoECommerce.Contains(filtros.Produto));

            // Categories come as a comma-separated list of codes.
            if (!string.IsNullOrWhiteSpace(filtros.CodCategorias))
            {
                // Empty entries are dropped, so "3,,5" gives 3 and 5. A non-numeric entry makes
                // int.Parse throw FormatException. The codes are cast to int? to compare with the
                // nullable category column.
                List<int?> categorias = filtros.CodCategorias.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(c => (int?)int.Parse(c.Trim())).ToList();
                query = query.Where(x => categorias.Contains(x.CodECommerceCategorias));
            }

            // A value of 0 or less means no highlight filter.
            if (filtros.CodProdutosDestaques > 0)
                query = query.Where(x => x.CodProdutosDestaquesPortal == filtros.CodProdutosDestaques);

            // CodigosProdutos must not be null, since Count is read directly.
            if (filtros.CodigosProdutos.Count > 0)
                query = query.Where(x => filtros.CodigosProdutos.Contains(x.Cod));

            // The package-adjusted stock is tested, so 5 units with a package size of 12 gives 0
            // and the product is dropped.
            if (filtros.ConsultaEstoque)
                query = query.Where(x => x.EstoqueDisponivel > 0);

            // Nothing has run against the database yet; the query executes when it is enumerated.
            return query;
        }

        /// <summary>
        /// The product's available stock per company and lot/grade, over the companies linked to
        /// the store.
        /// </summary>
        private IQueryable<LotesEstoque> GetQueryProdutosEstoquesLote(DataBaseEntities db, LotesEstoqueFiltros filtros)
        {
            // Returns one row per row of the stock query for the requested product; the inner join
            // to TAB_Produtos adds the description and lot flag.
            var queryDisp = new EstoqueDisponivelECommerce(filtros.CodECommerce, true, db).Query();

            return from est in queryDisp
                   join p in db.TAB_Produtos on est.CodProdutos equals p.Cod
                   where est.CodProdutos == filtros.CodProduto
                   select new LotesEstoque
                   {
                       // Lote repeats the product's ControlarLote on every row, 0 when it is null.
                       Cod = p.Cod,
                       Descricao = p.Descricao,
                       CodEmpresa = est.CodEmpresas,
                       Lote = p.ControlarLote ?? 0,
                       EstoqueDisponivel = est.Saldo,
                       LoteGrade = est.LoteGrade
                   };
        }
    }
}
