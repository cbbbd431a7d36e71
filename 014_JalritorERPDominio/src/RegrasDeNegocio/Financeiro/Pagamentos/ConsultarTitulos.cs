/*
 * Builds a filtered, sorted query of titles whose Tipo is "P", that have a barcode and whose
 * FormaPagamento is not "T", joined to their client record for the supplier name. Each row is
 * projected into MV_ConsultaTitulos. A LinqKit predicate is then assembled: it always limits rows
 * to the companies from Permissao.Empresas, and adds each optional filter set in FiltrosTitulos.
 * The predicate is applied through AsExpandable, an ordering is chosen from the requested column
 * and direction, and the query is returned without being executed.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario;
using System;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos
{
    public class ConsultarTitulos
    {
        private DataBaseEntities db;
        /// <summary>
        /// Uses the caller's context when one is given, otherwise creates its own; Permissao later
        /// receives this same context.
        /// </summary>
        public ConsultarTitulos(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public IQueryable<MV_ConsultaTitulos> CarregarDados(FiltrosTitulos filtros)
        {
            // The inner join drops titles that have no matching client, so they never appear in
            // the result.
            var query = from tit in db.TAB_FinanceiroTitulos

                        join cli in db.TAB_Clientes on tit.CodClientes equals cli.Cod

                        where tit.Tipo == "P" && !string.IsNullOrEmpty(tit.CodigoBarras) && tit.FormaPagamento != "T"

                        select new MV_ConsultaTitulos
                        {
                            Numero = tit.Numero,
                            NumeroSequencia = tit.Numero + "-" + (tit.Sequencia.ToString() ?? ""),
                            CodigoBarras = tit.CodigoBarras,
                            Fornecedor = cli.Descricao,
                            Valor = tit.Valor ?? 0,
                            DataEmissao = tit.DataEmissao ?? DateTime.MinValue,
                            DataVencimento = tit.DataVencimento ?? DateTime.MinValue,
                            CodEmpresas = tit.CodEmpresas ?? 0,
                            CodClientes = tit.CodClientes ?? 0,
                            CodFinanceiroTitulos = tit.Cod,
                            RemessaGerada = (tit.EnviadoBanco ?? 0) == 1 ? "Sim" : "Não",
                        };

            // Starting from True lets each And narrow the query; with no optional filters only the
            // company restriction remains.
            var predicado = PredicateBuilder.True<MV_ConsultaTitulos>();

            var queryEmpresaUsuario = new Permissao(db).Empresas();
            // This restriction is always added, so the optional company filter below can only
            // narrow the permitted companies, never widen them.
            predicado = predicado.And(x => queryEmpresaUsuario.Contains(x.CodEmpresas));

            // An empty list adds no company filter beyond the permitted companies.
            if (filtros.CodEmpresas.Count > 0)
            {
                predicado = predicado.And(x => filtros.CodEmpresas.Contains(x.CodEmpresas));
            }

            // A client code of zero or less means any client.
            if (filtros.CodClientes > 0)
            {
                predicado = predicado.And(x => x.CodClientes == filtros.CodClientes);
            }

            if (!string.IsNullOrEmpty(filtros.NumeroTitulo))
            {
                predicado = predicado.And(x => x.Numero == filtros.NumeroTitulo);
            }

            // MinValue is treated the same as no date; the bound is inclusive.
            if (filtros.DataInicial.HasValue && filtros.DataInicial != DateTime.MinValue)
            {
                // A TipoData other than these two cases adds no date bound at all.
                switch (filtros.TipoData)
                {
                    case TipoData.DataEmissao:
                        predicado = predicado.And(x => x.DataEmissao >= filtros.DataInicial);
                        break;
                    case TipoData.DataVencimento:
                        predicado = predicado.And(x => x.DataVencimento >= filtros.DataInicial);
                        break;
                }
            }

            // Inclusive upper bound, applied to the same date column as the lower bound.
            if (filtros.DataFinal.HasValue && filtros.DataFinal != DateTime.MinValue)
            {
                switch (filtros.TipoData)
                {
                    case TipoData.DataEmissao:
                        predicado = predicado.And(x => x.DataEmissao <= filtros.DataFinal);
                        break;
                    case TipoData.DataVencimento:
                        predicado = predicado.And(x => x.DataVencimento <= filtros.DataFinal);
                        break;
                }
            }

            // AsExpandable lets LinqKit expand the composed predicate so the query provider can
            // translate it.
            query = query.AsExpandable().Where(predicado);

            var coluna = "";
            // With no requested column or direction, the result sorts descending by Numero.
            var direcao = SortDirection.Descending;

            if (!string.IsNullOrEmpty(filtros.Ordem)) coluna = filtros.Ordem;
            if (filtros.DirecaoOrdem.HasValue) direcao = filtros.DirecaoOrdem.Value;

            // An unknown or empty column goes to the default, which always sorts descending by
            // Numero and ignores the requested direction. The "Numero" case sorts by the
            // NumeroSequencia text, so under text ordering "10-1" sorts before "9-1".
            switch (coluna)
            {
                case "Numero":
                    // Any direction other than Ascending sorts descending.
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.NumeroSequencia);
                    else
                        query = query.OrderByDescending(x => x.NumeroSequencia);
                    break;
                case "CodigoBarras":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.CodigoBarras);
                    else
                        query = query.OrderByDescending(x => x.CodigoBarras);
                    break;
                case "Fornecedor":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Fornecedor);
                    else
                        query = query.OrderByDescending(x => x.Fornecedor);
                    break;
                case "Valor":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Valor);
                    else
                        query = query.OrderByDescending(x => x.Valor);
                    break;
                case "DataEmissao":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.DataEmissao);
                    else
                        query = query.OrderByDescending(x => x.DataEmissao);
                    break;
                case "DataVencimento":
                    if (direcao == SortDirection.Ascending)
                        query = query.OrderBy(x => x.DataVencimento);
                    else
                        query = query.OrderByDescending(x => x.DataVencimento);
                    break;
                default:
                    query = query.OrderByDescending(x => x.Numero);
                    break;
            }

            // The query runs only when the caller enumerates it, so the context must still be open
            // at that point.
            return query;
        }

    }
}
