/*
 * Builds a query over the rows of TAB_RegrasAtribuicaoTabelasPreco and projects each one into
 * MV_RegraAtribuicaoTabelasPrecos. Each projected row carries its linked clients, states, fiscal
 * activities, client categories, situations and product price types. CarregarDados first composes
 * that projection from the context in _db. It then ANDs one condition per filled filter with
 * LinqKit's PredicateBuilder, expands the result through AsExpandable and applies an ordering
 * picked by column name. The query is deferred, so nothing reaches the database until the caller
 * enumerates the result, and _db must still be usable at that moment.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Regra.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Clientes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.AtividadeFiscal.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.CategoriaCliente.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Situacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.UF.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.ProdutosPrecosTipos.Entidades;
using System;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasAtribuicaoTabelas.Regra
{
    /// <summary>
    /// Holds no state besides the context, so one instance can build any number of queries, and
    /// each one reads from the same _db.
    /// </summary>
    public class ConsultarRegrasAtribuicaoTabelasPrecos
    {
        /// <summary>
        /// Every query returned by CarregarDados is bound to this context, so the queries only run
        /// while it is usable.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// When a caller passes its own context, the returned queries can be combined with other
        /// queries from that same context. Passing null makes the class create a fresh
        /// DataBaseEntities of its own.
        /// </summary>
        public ConsultarRegrasAtribuicaoTabelasPrecos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();

        }
        /// <summary>
        /// Returns an unexecuted IQueryable. The caller can still page it, count it or refine it,
        /// and the whole thing is translated at once when enumerated. The ordem argument selects
        /// the sort column by exact, case-sensitive name. direcaoOrdem only matters for the named
        /// columns, and it defaults to Descending.
        /// </summary>
        public IQueryable<MV_RegraAtribuicaoTabelasPrecos> CarregarDados(FiltrosRegrasAtribuicaoTabelasPrecos filtros, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // This projection is the base the filters below work on. Their conditions test the
            // projected child lists, not the raw link tables.
            IQueryable<MV_RegraAtribuicaoTabelasPrecos> retorno = (from r in _db.TAB_RegrasAtribuicaoTabelasPreco
                                                                   select new MV_RegraAtribuicaoTabelasPrecos
                                                                   {
                                                                       // TipoPessoaDescricao maps 0, 1 and 2 to the labels
                                                                       // shown. Any other value, for example -1, gets a
                                                                       // single space.
                                                                       Cod = r.Cod,
                                                                       Descricao = r.Descricao,
                                                                       TipoPessoa = r.TipoPessoa,
                                                                       TipoPessoaDescricao = r.TipoPessoa == 0 ? "Física" : r.TipoPessoa == 1 ? "Jurídica" : r.TipoPessoa == 2 ? "Ambos" : " ",
                                                                       RegrasAtribuicaoTabelasPrecoClientes = (from rCli in _db.TAB_RegrasAtribuicaoTabelasPrecoClientes
                                                                                                               join cli in _db.TAB_Clientes
                                                                                                               on rCli.CodClientes equals cli.Cod
                                                                                                               where rCli.CodRegrasAtribuicaoTabelasPreco == r.Cod
                                                                                                               orderby rCli.CodClientes
                                                                                                               select new MV_RegrasAtribuicaoTabelasPrecoClientes
                                                                                                               {
                                                                                                                   // The label is the client code, then " - ", then the
                                                                                                                   // first 20 characters of the client description. For
                                                                                                                   // example, code 15 with description "Mercado Central
                                                                                                                   // do Norte Ltda" gives "15 - Mercado Central do
                                                                                                                   // Norte".
                                                                                                                   CodClientes = cli.Cod,
                                                                                                                   Descricao = cli.Cod + " - " + cli.Descricao.Substring(0, 20)
                                                                                                               }).ToList(),
                                                                       RegrasAtribuicaoTabelasPrecoUF = (from rUF in _db.TAB_RegrasAtribuicaoTabelasPrecoUF
                                                                                                         where rUF.CodRegrasAtribuicaoTabelasPreco == r.Cod
                                                                                                         orderby rUF.Estado
                                                                                                         select new MV_RegrasAtribuicaoTabelasPrecosUF
                                                                                                         {
                                                                                                             // Estado is the value the Estados filter is compared
                                                                                                             // against further down.
                                                                                                             Estado = rUF.Estado
                                                                                                         }).ToList(),
                                                                       RegrasAtribuicaoTabelasPrecoAtividadeFiscal = (from rAtv in _db.TAB_RegrasAtribuicaoTabelasPrecoAtividadeFiscal
                                                                                                                      join atv in _db.TAB_ClientesAtividadeFiscal
                                                                                                                      on rAtv.CodClientesAtividadeFiscal equals atv.Cod
                                                                                                                      where rAtv.CodRegrasAtribuicaoTabelasPreco == r.Cod
                                                                                                                      orderby rAtv.CodClientesAtividadeFiscal
                                                                                                                      select new MV_RegrasAtribuicaoTabelasPrecoAtividadeFiscal
                                                                                                                      {
                                                                                                                          // The same "code - first 20 characters" label
                                                                                                                          // pattern used for clients is applied to fiscal
                                                                                                                          // activities.
                                                                                                                          CodClientesAtividadeFiscal = atv.Cod,
                                                                                                                          Descricao = atv.Cod + " - " + atv.Descricao.Substring(0, 20)
                                                                                                                      }).ToList(),
                                                                       RegrasAtribuicaoTabelasPrecoCategoriaCliente = (from rCat in _db.TAB_RegrasAtribuicaoTabelasPrecoCategoriaCliente
                                                                                                                       join cat in _db.TAB_ClientesCategoria
                                                                                                                                        on rCat.CodClientesCategoria equals cat.Cod
                                                                                                                       where rCat.CodRegrasAtribuicaoTabelasPreco == r.Cod
                                                                                                                       orderby rCat.CodClientesCategoria
                                                                                                                       select new MV_RegrasAtribuicaoTabelasPrecoCategoriaCliente
                                                                                                                       {
                                                                                                                           // The same label pattern is applied to client
                                                                                                                           // categories, with codes taken from
                                                                                                                           // TAB_ClientesCategoria.
                                                                                                                           CodClientesCategoria = cat.Cod,
                                                                                                                           Descricao = cat.Cod + " - " + cat.Descricao.Substring(0, 20)
                                                                                                                       }).ToList(),
                                                                       RegrasAtribuicaoTabelasPrecoSituacao = (from rSit in _db.TAB_RegrasAtribuicaoTabelasPrecoSituacao
                                                                                                           join sit in _db.TAB_ClientesSituacao
                                                                                                                            on rSit.CodClientesSituacao equals sit.Cod
                                                                                                           where rSit.CodRegrasAtribuicaoTabelasPreco == r.Cod
                                                                                                           orderby rSit.CodClientesSituacao
                                                                                                           select new MV_RegrasAtribuicaoTabelasPrecoSituacao
                                                                                                           {
                                                                                                               // The same label pattern is applied to client
                                                                                                               // situations, with codes taken from
                                                                                                               // TAB_ClientesSituacao.
                                                                                                               CodClientesSituacao = sit.Cod,
                                                                                                               Descricao = sit.Cod + " - " + sit.Descricao.Substring(0, 20)
                                                                                                           }).ToList(),
                                                                       RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos = (from rTab in _db.TAB_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos
                                                                                                                          join tab in _db.TAB_ProdutosPrecosTipos
                                                                                                                           on rTab.CodProdutosPrecosTipos equals tab.Cod
                                                                                                                          where rTab.CodRegrasAtribuicaoTabelasPreco == r.Cod
                                                                                                                          orderby rTab.CodProdutosPrecosTipos
                                                                                                                          select new MV_RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos
                                                                                                                          {
                                                                                                                              // The same label pattern is applied to product price
                                                                                                                              // types. Their codes are what the
                                                                                                                              // CodProdutosPrecosTipos filter tests.
                                                                                                                              CodProdutosPrecosTipos = tab.Cod,
                                                                                                                              Descricao = tab.Cod + " - " + tab.Descricao.Substring(0, 20)
                                                                                                                          }).ToList()
                                                                   });
            // Starting from True means that with no filters filled, every rule passes, and each
            // And below narrows the set further.
            Expression<Func<MV_RegraAtribuicaoTabelasPrecos, bool>> predicado = PredicateBuilder.True<MV_RegraAtribuicaoTabelasPrecos>();

            // Blank or whitespace-only search text adds no condition. Otherwise the rule's
            // Descricao must contain the text as a substring.
            if (!String.IsNullOrWhiteSpace(filtros.Pesquisar))
                predicado = PredicateBuilder.And<MV_RegraAtribuicaoTabelasPrecos>(predicado, x => x.Descricao.Contains(filtros.Pesquisar));
            // Values below 2 must match exactly: filtro 0 returns only rules stored with 0, and
            // filtro 1 does not return rules stored with 2. Any value of 2 or more instead accepts
            // the stored values -1, 0, 1 and 2. Rules with other stored values are excluded in
            // that case.
            if (filtros.TipoPessoa < 2)
                predicado = PredicateBuilder.And<MV_RegraAtribuicaoTabelasPrecos>(predicado, x => x.TipoPessoa == filtros.TipoPessoa);
            else
                predicado = PredicateBuilder.And<MV_RegraAtribuicaoTabelasPrecos>(predicado, x => x.TipoPessoa == 0 || x.TipoPessoa == 1 || x.TipoPessoa == 2 || x.TipoPessoa == -1);

            // Within one list the values are ORed. Estados {"SP","RJ"} keeps a rule linked to
            // either state, and a rule linked to neither is dropped. An empty list adds no
            // condition at all.
            if (filtros.Estados.Count > 0)
                predicado = PredicateBuilder.And<MV_RegraAtribuicaoTabelasPrecos>(predicado, x => filtros.Estados.Any(uf => x.RegrasAtribuicaoTabelasPrecoUF.Select(y => y.Estado).Contains(uf)));

            // Keeps rules linked to at least one of the selected fiscal activity codes. The lists
            // are combined with AND, so a rule must satisfy every non-empty list.
            if (filtros.AtividadeFiscal.Count > 0)
                predicado = PredicateBuilder.And<MV_RegraAtribuicaoTabelasPrecos>(predicado, x => filtros.AtividadeFiscal.Any(atv => x.RegrasAtribuicaoTabelasPrecoAtividadeFiscal.Select(y => y.CodClientesAtividadeFiscal).Contains(atv)));

            // Keeps rules linked to at least one selected client category code. An empty list
            // leaves the result unchanged.
            if (filtros.CategoriaCliente.Count > 0)
                predicado = PredicateBuilder.And<MV_RegraAtribuicaoTabelasPrecos>(predicado, x => filtros.CategoriaCliente.Any(cat => x.RegrasAtribuicaoTabelasPrecoCategoriaCliente.Select(y => y.CodClientesCategoria).Contains(cat)));

            // Keeps rules linked to at least one selected client situation code. An empty list
            // leaves the result unchanged.
            if (filtros.Situacao.Count > 0)
                predicado = PredicateBuilder.And<MV_RegraAtribuicaoTabelasPrecos>(predicado, x => filtros.Situacao.Any(sit => x.RegrasAtribuicaoTabelasPrecoSituacao.Select(y => y.CodClientesSituacao).Contains(sit)));

            // Keeps rules linked to at least one selected product price type code. The lambdas
            // capture filtros itself, so its lists are read when the query runs, not when it is
            // built here.
            if (filtros.CodProdutosPrecosTipos.Count > 0)
                predicado = PredicateBuilder.And<MV_RegraAtribuicaoTabelasPrecos>(predicado, x => filtros.CodProdutosPrecosTipos.Any(tab => x.RegrasAtribuicaoTabelasPrecoProdutosPrecosTipos.Select(y => y.CodProdutosPrecosTipos).Contains(tab)));

            // LinqKit's PredicateBuilder joins expressions with invocations. AsExpandable rewrites
            // those into one plain expression before the provider translates the Where.
            retorno = retorno.AsExpandable().Where(predicado);

            // Sorting comes after filtering, and it replaces any order the caller might have
            // expected from the base query.
            switch (ordem)
            {
                // Only an exact "Descricao" reaches this branch. Text such as "descricao" falls to
                // the default.
                case "Descricao":
                    // Any direction other than Ascending sorts descending, including the
                    // Descending default.
                    if (direcaoOrdem == SortDirection.Ascending)
                        retorno = retorno.OrderBy(x => x.Descricao);
                    else
                        retorno = retorno.OrderByDescending(x => x.Descricao);
                    break;
                // Sorts by the stored TipoPessoa number, not by the TipoPessoaDescricao label.
                case "TipoPessoa":
                    // The direction check works as it does for Descricao.
                    if (direcaoOrdem == SortDirection.Ascending)
                        retorno = retorno.OrderBy(x => x.TipoPessoa);
                    else
                        retorno = retorno.OrderByDescending(x => x.TipoPessoa);
                    break;
                // An empty, unknown or null ordem ends here. Sorting by Cod gives paging a stable
                // order.
                default:
                    // This default always sorts ascending, whatever direcaoOrdem says.
                    retorno = retorno.OrderBy(x => x.Cod);
                    break;
            }

            // The returned query still holds the filter lists and _db. Changes to either before
            // enumeration show up in the results.
            return retorno;
        }
    }
}
