/*
 * Builds a deferred Entity Framework query over notes with situation "N", each joined to its
 * client and projected into a view model whose quantity is summed from the note's items. Optional
 * filters are combined with LinqKit and applied to that query, and then it is sorted by a named
 * column. A filter is skipped when its value is zero, DateTime.MinValue or an empty list. The
 * query is returned unexecuted, so it runs only when the caller enumerates it, against the context
 * held by this instance.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaOrigem.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System;
using System.Linq;
using LinqKit;
using System.Data.Entity;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotaOrigem
{
    public class ConsultarNotaOrigem
    {
        private DataBaseEntities db;
        /// <summary>
        /// Uses the supplied context when one is given, so the query can share it with other work;
        /// otherwise it creates its own.
        /// </summary>
        public ConsultarNotaOrigem(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public IQueryable<MV_ConsultaNotaOrigem> CarregarDados(FiltrosConsultaNotaOrigem filtros, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var query = from nt in db.TAB_Notas
                        join cli in db.TAB_Clientes on nt.CodClientes equals cli.Cod
                        where nt.Situacao == "N"
                        select new MV_ConsultaNotaOrigem
                        {
                            CodNota = nt.Cod,
                            CodCliente = nt.CodClientes,
                            Cliente = cli.Descricao,
                            NumeroNota = nt.NumeroNota,
                            DataEmissao = nt.DataEmissao,
                            ValorContabil = nt.ValorContabil ?? 0,
                            CodEmpresa = nt.CodEmpresas,
                            CodFornecedor = nt.CodClientes,
                            TipoNota = nt.Tipo ?? false,
                            Quantidade = db.TAB_NotasItens.Where(ntit => ntit.CodNotas == nt.Cod && 
                                                                            (filtros.Safra > 0 ? filtros.Safra == ntit.Safra : true) && 
                                                                            (filtros.Produtos.Count > 0 ? filtros.Produtos.Contains(ntit.CodProdutos ?? 0) : true)).Sum(x => (decimal?)x.QuantidadeLiquida) ?? 0
                        };

            // Starts from an always-true predicate so each active filter can be ANDed onto it;
            // with no active filter every row passes.
            var predicado = PredicateBuilder.True<MV_ConsultaNotaOrigem>();

            if (filtros.CodEmpresa > 0)
            {
                predicado = predicado.And(x => x.CodEmpresa == filtros.CodEmpresa);
            }

            if (filtros.CodFornecedor > 0)
            {
                predicado = predicado.And(x => x.CodFornecedor == filtros.CodFornecedor);
            }

            // DateTime.MinValue means the date was not set; both date bounds are inclusive.
            if (filtros.DataInicial != DateTime.MinValue)
            {
                predicado = predicado.And(x => x.DataEmissao >= filtros.DataInicial);
            }

            if (filtros.DataFinal != DateTime.MinValue)
            {
                predicado = predicado.And(x => x.DataEmissao <= filtros.DataFinal);
            }

            if (filtros.Produtos?.Count > 0)
            {
                // Keeps notes with at least one item whose product is in the list; an item with a
                // null product code is compared as 0.
                predicado = predicado.And(x => db.TAB_NotasItens.Where(it => filtros.Produtos.Contains(it.CodProdutos ?? 0 ) && it.CodNotas == x.CodNota ).Select(it => it.CodProdutos ).Any());
            }

            if (filtros.NumeroNota > 0)
            {
                // A note-number search also limits results to notes whose TipoNota is false.
                predicado = predicado.And(x => x.NumeroNota == filtros.NumeroNota && x.TipoNota == false);
            }

            if (filtros.SomenteNotaEntrada)
            {
                predicado = predicado.And(x => x.TipoNota == false);
            }
            else
            {
                if (!filtros.Tipo.Equals((int)TipoTodosOuSaidaOuEntrada.Todos))
                    predicado = predicado = predicado.And(x=> x.TipoNota == (filtros.Tipo == (int)TipoTodosOuSaidaOuEntrada.Saida));
            }

            if (filtros.Safra > 0)
            {
                // Keeps notes that have at least one item in the requested crop year.
                predicado = predicado.And(x => db.TAB_NotasItens.Where(it => filtros.Safra == it.Safra && it.CodNotas == x.CodNota).Select(it => it.CodNotas).Any());
            }

            // AsExpandable lets LinqKit expand the combined predicate so Entity Framework can
            // translate it to SQL.
            query = query.AsExpandable().Where(predicado);

            // An empty or unknown column name falls back to descending emission date. A known
            // column sorts descending unless Ascending is passed.
            switch (ordem)
            {
                case "Cliente":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Cliente);
                    else                    
                        query = query.OrderByDescending(x => x.Cliente);
                    break;
                case "DataEmissao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.DataEmissao);
                    else
                        query = query.OrderByDescending(x => x.DataEmissao);
                    break;                
                case "CodNota":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.CodNota);
                    else
                        query = query.OrderByDescending(x => x.CodNota);
                    break;
                case "NumeroNota":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.NumeroNota);
                    else
                        query = query.OrderByDescending(x => x.NumeroNota);
                    break;
                case "ValorContabil":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.ValorContabil);
                    else
                        query = query.OrderByDescending(x => x.ValorContabil);
                    break;
                default:
                    query = query.OrderByDescending(x => x.DataEmissao);
                    break;
            }


            return query;
        }

    }
}
