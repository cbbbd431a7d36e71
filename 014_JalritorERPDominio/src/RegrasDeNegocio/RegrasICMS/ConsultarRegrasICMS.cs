/*
 * Builds a filtered, sorted query over ICMS rules, projecting each rule together with its linked
 * companies, operation natures, clients, NCM/CEST pairs and fiscal product categories. The
 * projection is built first, then a LinqKit predicate is assembled from whichever filters are set,
 * and finally one ordering is applied by column name. Nothing reaches the database until the
 * caller enumerates the returned query. Filters and sort keys are written against the projected
 * MV_RegrasICMS properties, so they use its defaulted values (0, "" or false) rather than the raw
 * nullable columns.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Linq;
using System.Web.UI.WebControls;
using LinqKit;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Clientes.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Empresas.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NCMCEST.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.NaturezaOperacao.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.ProdutosCategoriaFiscal.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS
{
    /// <summary>
    /// Holds one data context, so every query it returns can be enumerated only while that context
    /// is alive.
    /// </summary>
    public class ConsultarRegrasICMS
    {
        private DataBaseEntities _db;
        /// <summary>
        /// Uses the supplied context, so it can share one with other work, or creates its own when
        /// none is given.
        /// </summary>
        public ConsultarRegrasICMS(DataBaseEntities db = null)
        {
            _db = db ?? new DataBaseEntities();
        }

        /// <summary>
        /// Returns a deferred query: an empty ordem or any name not in the switch sorts ascending
        /// by Cod. A known column name with no direction given sorts descending, because the
        /// parameter defaults to Descending.
        /// </summary>
        public IQueryable<MV_RegrasICMS> CarregarDados(FiltrosRegrasICMS filtros, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // The activity and product joins are left joins through DefaultIfEmpty, so rules
            // without them still appear. Each child list is a correlated subquery ordered by its
            // code. Descriptions are shown as "code - " plus the first 20 characters. Inscrição
            // estadual 2 maps to "", 1 to "Com IE", and anything else, null included, to "Sem IE".
            IQueryable<MV_RegrasICMS> qry = from r in _db.TAB_RegrasICMS
                from ati in _db.TAB_ClientesAtividadeFiscal.Where(x => x.Cod == r.CodClientesAtividadeFiscal).DefaultIfEmpty()
                from prod in _db.TAB_Produtos.Where(x => x.Cod == r.CodProdutos).DefaultIfEmpty()
                select new MV_RegrasICMS {
                    Cod = r.Cod,
                    Descricao = r.Descricao,
                    NaturezasOperacaoRegrasICMS = _db.TAB_RegrasICMSNaturezaOperacao
                        .Join(_db.TAB_NaturezaOperacao, rnat => rnat.CodNaturezaOperacao, nat => nat.Cod, (rnat, nat) => new { rnat, nat })
                        .Where(x => x.rnat.CodRegrasICMS == r.Cod)
                        .Select(x => new MV_NaturezasOperacaoRegrasICMS { CodNaturezaOperacao = x.nat.Cod, Descricao = x.nat.Cod + " - " + x.nat.Descricao.Substring(0, 20) })
                        .OrderBy(x => x.CodNaturezaOperacao)
                        .ToList(),
                    EmpresasRegrasICMS = _db.TAB_RegrasICMSEmpresas
                        .Where(remp => remp.CodRegrasICMS == r.Cod)
                        .OrderBy(remp => remp.CodEmpresas)
                        .Select(remp => new MV_EmpresasRegrasICMS { CodEmpresas = remp.CodEmpresas ?? 0 })
                        .ToList(),
                    CFOP = r.CFOP,
                    ClientesRegrasICMS = _db.TAB_RegrasICMSClientes
                        .Join(_db.TAB_Clientes, rcli => rcli.CodClientes, cli => cli.Cod, (rcli, cli) => new { rcli, cli })
                        .Where(x => x.rcli.CodRegrasICMS == r.Cod)
                        .Select(x => new MV_ClientesRegrasICMS { CodClientes = x.rcli.CodClientes, Descricao = x.cli.Cod + " - " + x.cli.Descricao.Substring(0, 20) })
                        .OrderBy(x => x.CodClientes)
                        .ToList(),
                    InscricaoEstadual = r.InscricaoEstadual == 2 ? "" : (r.InscricaoEstadual == 1 ? "Com IE" : "Sem IE"),
                    CodInscricaoEstadual = r.InscricaoEstadual ?? 0,
                    CodTipoPessoa = r.TipoPessoa ?? 0,
                    CodRegime = r.CodRegime ?? 0,
                    ClientesAtividadeFiscal = ati != null ? ati.Descricao : "",
                    CodClientesAtividadeFiscal = ati != null ? ati.Cod : 0,
                    Regiao = r.Regiao,
                    Produto = prod != null ? prod.Cod + " - " + prod.Descricao.Substring(0, 20) : "",
                    CodProdutos = prod != null ? prod.Cod : 0,
                    NCMCESTRegrasICMS = _db.TAB_RegrasICMSNCM
                        .Where(rNcmCest => rNcmCest.CodRegrasICMS == r.Cod)
                        .OrderBy(rNcmCest => rNcmCest.NCM)
                        .ThenBy(rNcmCest => rNcmCest.CEST)
                        .Select(rNcmCest => new MV_NCMCESTRegrasICMS { NCM = rNcmCest.NCM, CEST = rNcmCest.CEST })
                        .ToList(),
                    Ativo = r.Ativo ?? false,
                    ProdutosCategoriasFiscais = _db.TAB_RegrasICMSProdutosCategoriaFiscal
                            .Where(rPcf => rPcf.CodRegrasICMS == r.Cod)
                            .OrderBy(rPcf => rPcf.CodProdutosCategoriaFiscal)
                            .Select(rPcf => new MV_ProdutosCategoriaFiscal {CodProdutosCategoriaFiscal = rPcf.CodProdutosCategoriaFiscal})
                            .ToList()
                };

            // Starts from an always-true predicate so each active filter can be ANDed on. Within
            // one list filter a rule matches if any selected code is linked to it, and separate
            // filters must all hold.
            var query = LinqKit.PredicateBuilder.True<MV_RegrasICMS>();

            // An empty list means no company filter. For example, with CodEmpresas {1, 3}, a rule
            // linked only to company 3 matches.
            if (filtros.CodEmpresas.Count > 0)
                query = query.And(x => filtros.CodEmpresas.Any(emp => x.EmpresasRegrasICMS.Select(y => y.CodEmpresas).Contains(emp)));
            if (filtros.CodNaturezas.Count > 0)
                query = query.And(x => filtros.CodNaturezas.Any(nat => x.NaturezasOperacaoRegrasICMS.Select(y => y.CodNaturezaOperacao).Contains(nat)));
            // Exact match on CFOP. A null or empty filter value skips this condition.
            if (!string.IsNullOrEmpty(filtros.CFOP))
                query = query.And(x => x.CFOP.Equals(filtros.CFOP));
            if (filtros.CodClientes.Count > 0)
                query = query.And(x => filtros.CodClientes.Any(cli => x.ClientesRegrasICMS.Select(y => y.CodClientes).Contains(cli)));
            // The value 2 disables this filter. Because null is projected as 0, a filter of 0 also
            // returns rules whose stored value is null.
            if (filtros.CodInscricaoEstadual != 2)
                query = query.And(x => x.CodInscricaoEstadual == filtros.CodInscricaoEstadual);
            // -1 or less means any person type. A filter of 0 also matches rules where the column
            // is null.
            if (filtros.CodTipoPessoa > -1)
                query = query.And(x => x.CodTipoPessoa == filtros.CodTipoPessoa);
            // -1 or less means any regime. Null regimes project to 0 and so match a filter of 0.
            if (filtros.CodRegime > -1)
                query = query.And(x => x.CodRegime == filtros.CodRegime);
            // Only positive codes filter here. Rules without an activity project to 0, so they are
            // excluded whenever this filter is set.
            if (filtros.CodClientesAtividadeFiscal > 0)
                query = query.And(x => x.CodClientesAtividadeFiscal == filtros.CodClientesAtividadeFiscal);
            // Substring match on the Regiao text: a rule matches when any selected UF appears
            // anywhere inside it, not only as a whole entry.
            if (filtros.UF.Count > 0)
                query = query.And(x => filtros.UF.Any(uf => x.Regiao.Contains(uf)));
            if (filtros.CodProdutos > 0)
                query = query.And(x => x.CodProdutos == filtros.CodProdutos);
            // Matches when any selected NCM is among the rule's NCM/CEST pairs. It is checked
            // independently of the CEST filter below, so the two may match different pairs.
            if (filtros.NCM.Count > 0)
                query = query.And(x => filtros.NCM.Any(ncm => x.NCMCESTRegrasICMS.Select(y => y.NCM).Contains(ncm)));
            if (filtros.CEST.Count > 0)
                query = query.And(x => filtros.CEST.Any(cest => x.NCMCESTRegrasICMS.Select(y => y.CEST).Contains(cest)));
            if (filtros.CodProdutosCategoriasFiscais.Count > 0)
                query = query.And(x => filtros.CodProdutosCategoriasFiscais.Any(cat => x.ProdutosCategoriasFiscais.Select(y => y.CodProdutosCategoriaFiscal).Contains(cat)));
            // "A" keeps active rules and "I" inactive ones. Rules with a null Ativo count as
            // inactive, and any other value applies no filter.
            if (filtros.Situacao.Equals("A"))
                query = query.And(x => x.Ativo == true);
            else if (filtros.Situacao.Equals("I"))
                query = query.And(x => x.Ativo == false);

            // AsExpandable lets LinqKit expand the composed predicate so the query provider can
            // translate it. Applying it after the projection is why the filters target
            // MV_RegrasICMS properties.
            qry = qry.AsExpandable().Where(query);

            // Each case replaces any earlier ordering, so exactly one sort key is applied.
            switch (ordem)
            {
                case "Cod":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.Cod);
                    else
                        qry = qry.OrderByDescending(x => x.Cod);
                    break;
                case "Descricao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.Descricao);
                    else
                        qry = qry.OrderByDescending(x => x.Descricao);
                    break;
                // List columns sort by the first code in the list, which the projection orders
                // ascending, so effectively by the lowest code. A rule with an empty list sorts by
                // the type's default value.
                case "CodEmpresas":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.EmpresasRegrasICMS.Select(y => y.CodEmpresas).FirstOrDefault());
                    else
                        qry = qry.OrderByDescending(x => x.EmpresasRegrasICMS.Select(y => y.CodEmpresas).FirstOrDefault());
                    break;
                case "NaturezaOperacao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.NaturezasOperacaoRegrasICMS.Select(y => y.CodNaturezaOperacao).FirstOrDefault());
                    else
                        qry = qry.OrderByDescending(x => x.NaturezasOperacaoRegrasICMS.Select(y => y.CodNaturezaOperacao).FirstOrDefault());
                    break;
                case "CFOP":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.CFOP);
                    else
                        qry = qry.OrderByDescending(x => x.CFOP);
                    break;
                case "Clientes":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.ClientesRegrasICMS.Select(y => y.CodClientes).FirstOrDefault());
                    else
                        qry = qry.OrderByDescending(x => x.ClientesRegrasICMS.Select(y => y.CodClientes).FirstOrDefault());
                    break;
                // Sorts by the display label ("", "Com IE", "Sem IE") rather than the numeric
                // code.
                case "InscricaoEstadual":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.InscricaoEstadual);
                    else
                        qry = qry.OrderByDescending(x => x.InscricaoEstadual);
                    break;
                case "TipoPessoa":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.CodTipoPessoa);
                    else
                        qry = qry.OrderByDescending(x => x.CodTipoPessoa);
                    break;
                case "Regime":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.CodRegime);
                    else
                        qry = qry.OrderByDescending(x => x.CodRegime);
                    break;
                case "ClientesAtividadeFiscal":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.ClientesAtividadeFiscal);
                    else
                        qry = qry.OrderByDescending(x => x.ClientesAtividadeFiscal);
                    break;
                case "Regiao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.Regiao);
                    else
                        qry = qry.OrderByDescending(x => x.Regiao);
                    break;
                // Sorts by product code, not by the displayed "code - description" text. Rules
                // without a product sort as 0.
                case "Produto":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.CodProdutos);
                    else
                        qry = qry.OrderByDescending(x => x.CodProdutos);
                    break;
                // Uses the first pair of the NCM-then-CEST ordered list, so it is the rule's
                // lowest NCM.
                case "NCM":
                    if (direcaoOrdem == SortDirection.Ascending)
                        qry = qry.OrderBy(x => x.NCMCESTRegrasICMS.Select(y => y.NCM).FirstOrDefault());
                    else
                        qry = qry.OrderByDescending(x => x.NCMCESTRegrasICMS.Select(y => y.NCM).FirstOrDefault());
                    break;
                // Any unrecognised name falls back to ascending Cod and ignores direcaoOrdem.
                default:
                    qry = qry.OrderBy(x => x.Cod);
                    break;
            }

            // Still an unexecuted query, so callers can add paging or further filters before it
            // runs.
            return qry;
        }
    }
}
