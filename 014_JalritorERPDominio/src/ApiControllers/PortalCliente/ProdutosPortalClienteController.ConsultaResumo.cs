/*
 * Builds a deferred Entity Framework query that lists active catalog products for a customer
 * portal. Each row carries a category, a display description, available stock, a regular price and
 * a promotional price. The shop's configuration decides how products are found: either through
 * their own category assignment in the shop's product table, or through product group membership.
 * Stock comes from a separate available-stock query, limited to companies whose stock is
 * integrated. Prices follow the customer's price type when one is set, and when packaging control
 * is on, stock is counted in whole packages and prices are scaled to the package. The result is
 * then narrowed to the requested product codes.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity;
using System.Linq;
using System.Net.Http;
using System.Web.Http;
using System.Web.Http.Description;
using Jalritor.ERP.Dominio.ApiControllers.PortalCliente.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades;
using System.Data.Entity.Core.Objects;
using Evvavex.Util;
using LinqKit;

namespace Jalritor.ERP.Dominio.ApiControllers.PortalCliente
{
    public partial class ProdutosPortalClienteController : ApiController
    {
        /// <summary>
        /// Returns a query that has not yet run. The caller enumerates it, and only then are the
        /// subqueries below translated to SQL and executed. The client lookup and the company list,
        /// by contrast, are read immediately when this method runs.
        /// </summary>
        private IQueryable<Produtos> GetQueryProdutosResumo(DataBaseEntities db, TAB_ECommerce tabECommerce, ProdutosFiltros filtros)
        {
            IQueryable<Produtos> retorno;
            // Only companies flagged to integrate stock are passed to the stock query, so stock
            // held by any other company is left out of EstoqueDisponivel.
            List<int> codEmpresasIntegrar = tabECommerce.TAB_ECommerceEmpresasEstoquePortal.Where(x => x.IntegrarEstoque == true).Select(x => x.CodEmpresas).ToList();
            // The client supplies its own price type. A value above zero replaces the shop's
            // default price type in the Preco projection of both branches.
            TAB_Clientes clientes = db.TAB_Clientes.Find(filtros.CodClientes);
            // queryDisp is composed into every projected row and summed per product over its
            // Saldo.
            var queryDisp = new EstoqueDisponivelECommerce(tabECommerce, false, db).Query(codEmpresasIntegrar);
            bool concatenarReferenciaDescricaoProdutos = ((bool?)tabECommerce.ConcatenarReferenciaDescricaoProdutos).Bool();
            bool utilizarControleQuantidadePorEmbalagem = tabECommerce.UtilizarControleQuantidadeEmbalagemPedidoPortalCliente.Bool();

            // With CadastrarCategorias, a product's category comes from its own shop record.
            // Otherwise the product group serves as the category.
            if (tabECommerce.OrigemCategorias.GetValueOrDefault() == OrigemCategorias.CadastrarCategorias)
            {
                // The inner join keeps only products that have a shop record for this shop with a
                // category assigned, giving one row per such record.
                retorno = (from p in db.TAB_Produtos
                           join pec in db.TAB_ProdutosECommerce on p.Cod equals pec.CodProdutos
                           where pec.CodECommerce == tabECommerce.Cod && pec.CodEcommerceCategorias != null
                           && p.Ativo == true
                           select new Produtos()
                           {
                               // When the concatenation flag is set and the reference is
                               // non-empty, the description becomes "Descricao - Referencia".
                               // Under packaging control with a package size above zero, stock is
                               // counted in whole packages: Saldo 25 with 12 per package gives
                               // Floor(25 / 12) = 2. Otherwise the raw Saldo total is used, and no
                               // stock rows give 0. Prices sum the matching price rows, with
                               // DefaultIfEmpty turning no rows into 0. Under packaging control, a
                               // unit price of 3.50 with 12 per package yields 42.00. The
                               // promotional price uses only the shop's promotion price type,
                               // never the client's.
                               Cod = p.Cod,
                               CodECommerceCategorias = pec.CodEcommerceCategorias,
                               Descricao = (concatenarReferenciaDescricaoProdutos && p.Referencia != null && p.Referencia != string.Empty) ? p.Descricao + " - " + p.Referencia : p.Descricao,
                               DescricaoProdutoECommerce = db.TAB_ProdutosECommerce.Where(x => x.CodProdutos == p.Cod && x.CodECommerce == filtros.CodECommerce && x.Descricao != "").Select(pec => pec.Descricao).FirstOrDefault(),
                               EstoqueDisponivel = utilizarControleQuantidadePorEmbalagem && (p.QuantidadeProdutosEmbalagem ?? 0) > 0 ? Math.Floor(((decimal?)queryDisp.Where(x => x.CodProdutos == p.Cod).Sum(x => x.Saldo) ?? 0) / (p.QuantidadeProdutosEmbalagem ?? 1)) : ((decimal?)queryDisp.Where(x => x.CodProdutos == p.Cod).Sum(x => x.Saldo) ?? 0),
                               Preco = utilizarControleQuantidadePorEmbalagem && (p.QuantidadeProdutosEmbalagem ?? 0) > 0 ? (db.TAB_ProdutosPrecos.Where(pre => pre.CodProdutos == p.Cod && pre.CodProdutosPrecosTipos == (
                                 clientes.CodProdutosPrecosTipos > 0 ? clientes.CodProdutosPrecosTipos : (int?)tabECommerce.CodProdutosPrecosTiposPreco))
                                     .Select(pre => pre.Preco).DefaultIfEmpty().Select(pre => pre ?? 0).Sum() * (p.QuantidadeProdutosEmbalagem ?? 0)) : (db.TAB_ProdutosPrecos.Where(pre => pre.CodProdutos == p.Cod && pre.CodProdutosPrecosTipos == (
                                 clientes.CodProdutosPrecosTipos > 0 ? clientes.CodProdutosPrecosTipos : (int?)tabECommerce.CodProdutosPrecosTiposPreco))
                                     .Select(pre => pre.Preco).DefaultIfEmpty().Select(pre => pre ?? 0).Sum()),
                               PrecoPromocao = utilizarControleQuantidadePorEmbalagem && (p.QuantidadeProdutosEmbalagem ?? 0) > 0 ? (db.TAB_ProdutosPrecos.Where(pre => pre.CodProdutos == p.Cod && pre.CodProdutosPrecosTipos == (
                                 tabECommerce.CodProdutosPrecosTiposPrecoPromocao))
                                     .Select(pre => pre.Preco).DefaultIfEmpty().Select(pre => pre ?? 0).Sum() * (p.QuantidadeProdutosEmbalagem ?? 0)) : (db.TAB_ProdutosPrecos.Where(pre => pre.CodProdutos == p.Cod && pre.CodProdutosPrecosTipos == (
                                 tabECommerce.CodProdutosPrecosTiposPrecoPromocao))
                                     .Select(pre => pre.Preco).DefaultIfEmpty().Select(pre => pre ?? 0).Sum()),
                               QuantidadeProdutosEmbalagem = utilizarControleQuantidadePorEmbalagem ? (p.QuantidadeProdutosEmbalagem ?? 0) : 0,
                               UnidadeVendaEmbalagem = p.UnidadeVendaEmbalagem,
                               UnidadeVenda = p.UnidadeVenda
                           });

            }
            else
            {
                // A product is listed when it has a shop record for filtros.CodECommerce, or when
                // its group is mapped to one of that shop's categories. The inner join with the
                // groups also drops products whose group code matches no group.
                retorno = (from p in db.TAB_Produtos
                           join pg in db.TAB_ProdutosGrupos on p.CodProdutosGrupos equals pg.Cod
                           where (p.Ativo == true) && (
                               (db.TAB_ProdutosECommerce.Where(pec => pec.CodProdutos == p.Cod && pec.CodECommerce == filtros.CodECommerce).Count() > 0
                               || db.TAB_EcommerceCategorias.Where(ecc => ecc.CodECommerce == filtros.CodECommerce).Select(ecc => ecc.CodProdutosGrupos).Contains(p.CodProdutosGrupos))
                               )
                           select new Produtos()
                           {
                               // Uses the same projection as the other branch except for the
                               // category, which here is the group code. DescricaoProdutoECommerce
                               // takes the first non-empty shop description, or null when there is
                               // none.
                               Cod = p.Cod,
                               CodECommerceCategorias = pg.Cod,
                               Descricao = (concatenarReferenciaDescricaoProdutos && p.Referencia != null && p.Referencia != string.Empty) ? p.Descricao + " - " + p.Referencia : p.Descricao,
                               DescricaoProdutoECommerce = db.TAB_ProdutosECommerce.Where(pec => pec
                                     .CodProdutos == p.Cod && pec.CodECommerce == filtros.CodECommerce && pec.Descricao != "").Select(pec => pec.Descricao).FirstOrDefault(),
                               EstoqueDisponivel = utilizarControleQuantidadePorEmbalagem && (p.QuantidadeProdutosEmbalagem ?? 0) > 0 ? Math.Floor(((decimal?)queryDisp.Where(x => x.CodProdutos == p.Cod).Sum(x => x.Saldo) ?? 0) / (p.QuantidadeProdutosEmbalagem ?? 1)) : ((decimal?)queryDisp.Where(x => x.CodProdutos == p.Cod).Sum(x => x.Saldo) ?? 0),
                               Preco = utilizarControleQuantidadePorEmbalagem && (p.QuantidadeProdutosEmbalagem ?? 0) > 0 ? (db.TAB_ProdutosPrecos.Where(pre => pre.CodProdutos == p.Cod && pre.CodProdutosPrecosTipos == (
                                 clientes.CodProdutosPrecosTipos > 0 ? clientes.CodProdutosPrecosTipos : (int?)tabECommerce.CodProdutosPrecosTiposPreco))
                                     .Select(pre => pre.Preco).DefaultIfEmpty().Select(pre => pre ?? 0).Sum() * (p.QuantidadeProdutosEmbalagem ?? 0)) : (db.TAB_ProdutosPrecos.Where(pre => pre.CodProdutos == p.Cod && pre.CodProdutosPrecosTipos == (
                                 clientes.CodProdutosPrecosTipos > 0 ? clientes.CodProdutosPrecosTipos : (int?)tabECommerce.CodProdutosPrecosTiposPreco))
                                     .Select(pre => pre.Preco).DefaultIfEmpty().Select(pre => pre ?? 0).Sum()),
                               PrecoPromocao = utilizarControleQuantidadePorEmbalagem && (p.QuantidadeProdutosEmbalagem ?? 0) > 0 ? (db.TAB_ProdutosPrecos.Where(pre => pre.CodProdutos == p.Cod && pre.CodProdutosPrecosTipos == (
                                 tabECommerce.CodProdutosPrecosTiposPrecoPromocao))
                                     .Select(pre => pre.Preco).DefaultIfEmpty().Select(pre => pre ?? 0).Sum() * (p.QuantidadeProdutosEmbalagem ?? 0)) : (db.TAB_ProdutosPrecos.Where(pre => pre.CodProdutos == p.Cod && pre.CodProdutosPrecosTipos == (
                                 tabECommerce.CodProdutosPrecosTiposPrecoPromocao))
                                     .Select(pre => pre.Preco).DefaultIfEmpty().Select(pre => pre ?? 0).Sum()),
                               QuantidadeProdutosEmbalagem = utilizarControleQuantidadePorEmbalagem ? (p.QuantidadeProdutosEmbalagem ?? 0) : 0,
                               UnidadeVendaEmbalagem = p.UnidadeVendaEmbalagem,
                               UnidadeVenda = p.UnidadeVenda
                           });
            }

            // Starting from True means And leaves only the product code filter. Contains becomes
            // an SQL IN list, so an empty CodigosProdutos matches no product.
            var predicado = PredicateBuilder.True<Produtos>();
            predicado = predicado.And(x => filtros.CodigosProdutos.Contains(x.Cod));

            // AsExpandable lets LinqKit expand the combined predicate before Entity Framework
            // translates the query.
            retorno = retorno.AsExpandable().Where(predicado);
            return retorno;

        }
    }
}
