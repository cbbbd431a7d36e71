/*
 * Lists an order's products that still have quantity left to assign to a building phase. For each
 * product it also returns what is already recorded for one chosen pavement, phase and sub-phase.
 * The constructor picks the database context, and the single method builds one deferred query from
 * it and runs it.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidoItensFasesObra.Entidades;
using System.Collections.Generic;
using System.Linq;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidoItensFasesObra
{
    public class ConsultarFasesObra
    {
        private DataBaseEntities _db;

        /// <summary>
        /// Uses the caller's context when one is given, so the query can share it; otherwise it
        /// creates its own context.
        /// </summary>
        public ConsultarFasesObra(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public List<MV_ProdutosFase> CarregarDadosAdicionarProdutosFase(int codPedidos, int codPavimento, int codFase, int codSubFase)
        {
            // A null pavement, phase or sub-phase counts as 0, so passing 0 matches rows where
            // that column is null.
            var queryFasesItem = _db.TAB_PedidosItensFasesObra.Where(fasesItem => (fasesItem.CodPavimento ?? 0) == codPavimento &&
                                                                                    (fasesItem.CodFase ?? 0) == codFase &&
                                                                                    (fasesItem.CodSubFase ?? 0) == codSubFase);

            // Available quantity is the item quantity minus the phase quantities for that item and
            // product across all phases, not just the chosen one. The id and quantity fields cover
            // only the chosen phase, and the id is 0 when that phase has no row. The decimal?
            // casts let an empty sum come back as null, which becomes 0. For example, quantity 10
            // with 4 assigned overall, 3 of them in this phase, gives available 6 and phase
            // quantity 3.
            var query = _db.TAB_PedidosItens.Join(_db.TAB_Produtos, it => it.CodProdutos,
                                                        prod => prod.Cod, (it, prod) => new { it, prod })
                                                        .Where(x => x.it.CodPedidos == codPedidos)
                                                        .Select(x => new MV_ProdutosFase
                                                        {
                                                            CodPedidosItens = x.it.Cod,
                                                            CodProdutos = x.prod.Cod,
                                                            DescricaoProduto = x.prod.Descricao,
                                                            QuantidadeDisponivel = (x.it.Quantidade ?? 0) - 
                                                                                   ((decimal?)_db.TAB_PedidosItensFasesObra.Where(fases => fases.CodPedidosItens == x.it.Cod &&
                                                                                                                                   fases.CodProdutos == x.prod.Cod).Select(fases => fases.Quantidade).Sum() ?? 0),
                                                            CodPedidosItensFasesObra = queryFasesItem.Where(fasesItem => fasesItem.CodPedidosItens == x.it.Cod &&
                                                                                                                         fasesItem.CodProdutos == x.prod.Cod)
                                                                                                                         .Select(fasesItem => fasesItem.Cod).FirstOrDefault(),
                                                            QuantidadePedidosItensFasesObra = ((decimal?)queryFasesItem.Where(fasesItem => fasesItem.CodPedidosItens == x.it.Cod &&
                                                                                                                                  fasesItem.CodProdutos == x.prod.Cod).Select(fasesItem => fasesItem.Quantidade).Sum() ?? 0)
                                                        });

            // Items already fully assigned are dropped, even if part of their quantity sits in the
            // chosen phase.
            query = query.Where(x => x.QuantidadeDisponivel > 0).OrderBy(x => x.DescricaoProduto);

            // The database runs the query only here.
            return query.ToList();
        }
    }
}
