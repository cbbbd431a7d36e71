/*
 * Builds a filterable, sortable query over document-sending rules. Each rule row is projected into
 * a view model that carries its linked companies, operation natures, clients, products and product
 * groups as lists of code plus short description. A predicate is then assembled from the filter
 * object and applied through LinqKit, and an ordering is added. The query is returned without
 * being run, so it executes against this instance's context when the caller enumerates it.
 */
using System;
using System.Linq;
using System.Web.UI.WebControls;
using System.Linq.Expressions;
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.NaturezasOperacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Empresas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Clientes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.Produtos.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos.ProdutosGrupos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasEnvioDocumentos
{
    public class ConsultarRegrasEnvioDocumentos
    {
        private DataBaseEntities _db;

        /// <summary>
        /// When a context is passed in, the returned query runs on the caller's context and can be
        /// combined with its other queries. Otherwise a new context is created for this instance.
        /// </summary>
        public ConsultarRegrasEnvioDocumentos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_RegrasEnvioDocumentos> CarregarDados(FiltrosRegrasEnvioDocumentos filtros, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var q = _db.TAB_RegrasEnvioDocumentos;
            // Each child list is a correlated subquery. It joins the rule's link table to the
            // master table, keeps the rows for this rule's Cod and orders them by the linked code.
            // Descriptions read "code - first 20 characters", so code 7 with description
            // "Transportadora Central Ltda" becomes "7 - Transportadora Central". A null Ativo is
            // projected as false, so such rules count as inactive in the Situacao filter.
            var resultado = q.Select(r => new MV_RegrasEnvioDocumentos
            {
                Cod = r.Cod,
                Ativo = r.Ativo ?? false,
                Descricao = r.Descricao,
                EmpresasRegrasEnvioDocumentos = _db.TAB_RegrasEnvioDocumentosEmpresas.Join(_db.TAB_Empresas, remp => remp.CodEmpresas, emp => emp.Cod, (remp, emp) => new { remp, emp })
                                                                      .Where(x => x.remp.CodRegrasEnvioDocumentos == r.Cod)
                                                                      .OrderBy(x => x.remp.CodEmpresas)
                                                                      .Select(x => new MV_EmpresasRegrasEnvioDocumentos { CodEmpresas = x.emp.Cod, Descricao = x.emp.Cod + " - " + x.emp.Descricao.Substring(0, 20) }).ToList(),
                NaturezasRegrasEnvioDocumentos = _db.TAB_RegrasEnvioDocumentosNaturezas.Join(_db.TAB_NaturezaOperacao, rnat => rnat.CodNaturezaOperacao, nat => nat.Cod, (rnat, nat) => new { rnat, nat })
                                                                      .Where(x => x.rnat.CodRegrasEnvioDocumentos == r.Cod)
                                                                      .OrderBy(x => x.rnat.CodNaturezaOperacao)
                                                                      .Select(x => new MV_NaturezasOperacaoRegrasEnvioDocumentos { CodNaturezaOperacao = x.nat.Cod, Descricao = x.nat.Cod + " - " + x.nat.Descricao.Substring(0, 20) }).ToList(),
                ClientesRegrasEnvioDocumentos = _db.TAB_RegrasEnvioDocumentosClientes.Join(_db.TAB_Clientes, rcli => rcli.CodClientes, cli => cli.Cod, (rcli, cli) => new { rcli, cli })
                                                                      .Where(x => x.rcli.CodRegrasEnvioDocumentos == r.Cod)
                                                                      .OrderBy(x => x.rcli.CodClientes)
                                                                      .Select(x => new MV_ClientesRegrasEnvioDocumentos { CodClientes = x.cli.Cod, Descricao = x.cli.Cod + " - " + x.cli.Descricao.Substring(0, 20) }).ToList(),
                ProdutosRegrasEnvioDocumentos = _db.TAB_RegrasEnvioDocumentosProdutos.Join(_db.TAB_Produtos, rprod => rprod.CodProdutos, prod => prod.Cod, (rprod, prod) => new { rprod, prod })
                                                                      .Where(x => x.rprod.CodRegrasEnvioDocumentos == r.Cod)
                                                                      .OrderBy(x => x.rprod.CodProdutos)
                                                                      .Select(x => new MV_ProdutosRegrasEnvioDocumentos { CodProdutos = x.prod.Cod, Descricao = x.prod.Cod + " - " + x.prod.Descricao.Substring(0, 20) }).ToList(),
                ProdutosGruposRegrasEnvioDocumentos = _db.TAB_RegrasEnvioDocumentosProdutosGrupos.Join(_db.TAB_ProdutosGrupos, rgrup => rgrup.CodProdutosGrupos, grup => grup.Cod, (rgrup, grup) => new { rgrup, grup })
                                                                      .Where(x => x.rgrup.CodRegrasEnvioDocumentos == r.Cod)
                                                                      .OrderBy(x => x.rgrup.CodProdutosGrupos)
                                                                      .Select(x => new MV_ProdutosGruposRegrasEnvioDocumentos { CodProdutosGrupos = x.grup.Cod, Descricao = x.grup.Cod + " - " + x.grup.Descricao.Substring(0, 20) }).ToList()
            });

            // The predicate starts as true so each filter can be chained with And. With no filters
            // set, every rule passes. The composed expression holds nested predicates, which is
            // why it is applied through AsExpandable so LinqKit can expand it for the query
            // provider.
            Expression<Func<MV_RegrasEnvioDocumentos, bool>> whereClause = PredicateBuilder.True<MV_RegrasEnvioDocumentos>();

            // Within one list, a rule matches if it is linked to any selected code. Across lists,
            // the conditions are combined with And. For example, CodEmpresas {1,2} with
            // CodClientes {5} keeps rules linked to company 1 or 2 and also to client 5. An empty
            // list adds no restriction. Count is read on every filter list, so none may be null.
            if (filtros.CodEmpresas.Count > 0)
                whereClause = whereClause.And(x => filtros.CodEmpresas.Any(emp => x.EmpresasRegrasEnvioDocumentos.Select(y => y.CodEmpresas).Contains(emp)));
            
            if (filtros.CodNaturezas.Count > 0)
                whereClause = whereClause.And(x => filtros.CodNaturezas.Any(nat => x.NaturezasRegrasEnvioDocumentos.Select(y => y.CodNaturezaOperacao).Contains(nat)));

            if (filtros.CodClientes.Count > 0)
                whereClause = whereClause.And(x => filtros.CodClientes.Any(cli => x.ClientesRegrasEnvioDocumentos.Select(y => y.CodClientes).Contains(cli)));

            if (filtros.CodProdutos.Count > 0)
                whereClause = whereClause.And(x => filtros.CodProdutos.Any(prod => x.ProdutosRegrasEnvioDocumentos.Select(y => y.CodProdutos).Contains(prod)));

            if (filtros.CodProdutosGrupos.Count > 0)
                whereClause = whereClause.And(x => filtros.CodProdutosGrupos.Any(grup => x.ProdutosGruposRegrasEnvioDocumentos.Select(y => y.CodProdutosGrupos).Contains(grup)));
            
            // Situacao "A" keeps only active rules and "I" only inactive ones. Any other value
            // adds no status filter. Equals is called on the value, so it must not be null.
            if (filtros.Situacao.Equals("A"))
                whereClause = whereClause.And(x => x.Ativo == true);
            
            else if (filtros.Situacao.Equals("I"))
                whereClause = whereClause.And(x => x.Ativo == false);

            // Aplica filtros
            resultado = resultado.AsExpandable().Where(whereClause);

            // Ordem
            switch (ordem)
            {
                // Only "Cod" honours direcaoOrdem, and its default is Descending. So passing "Cod"
                // alone sorts from the highest code down.
                case "Cod":
                    resultado = direcaoOrdem == SortDirection.Ascending ? resultado.OrderBy(x => x.Cod) : resultado.OrderByDescending(x => x.Cod);
                    break;

                // Any other ordem, including the default empty string, ignores direcaoOrdem and
                // sorts ascending by Cod.
                default:
                    resultado = resultado.OrderBy(x => x.Cod);
                    break;
            }

            // The result is still an IQueryable, so callers can page or filter it further before
            // it reaches the database.
            return resultado;
        }
    }
}
