/*
 * Builds SQL Server query text for exporting one company's data. There is one static method per
 * data set: the company record, invoice lines, daily stock per lot and monthly billing totals.
 * Each public method first reduces the company code to its digits with SomenteDigitos, then
 * appends the SQL clause by clause to a StringBuilder and returns the text for the caller to run.
 * Invoice and Stock begin with a WITH clause that ImplantaHelper builds for the FMC supplier type,
 * and their SELECTs read the CTE names that this helper text must define. Date bounds are inlined
 * as text from FormatHelper.Data.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Evvavex.Util;
using System;
using System.Linq;
using System.Text;

namespace Jalritor.ERP.Dominio.Integracoes.Implanta
{
    /// <summary>
    /// Holds no state and every method is static string building, so the methods can be called in
    /// any order and from any thread.
    /// </summary>
    public class Fmc
    {
        /// <summary>
        /// Returns a query for a single row describing the company whose Cod equals the digits of
        /// codi_rev: its code, corporate name, CNPJ and the IBGE code of its city.
        /// </summary>
        public static string Distributor(string codi_rev)
        {
            codi_rev = SomenteDigitos(codi_rev);

            var sb = new StringBuilder();

            sb.AppendLine(" SELECT ");
            sb.AppendLine("    CONVERT(VARCHAR(20), emp.Cod) AS codi_rev, ");
            sb.AppendLine("    CONVERT(VARCHAR(60), emp.RazaoSocial) AS raza_rev, ");
            sb.AppendLine("    CONVERT(VARCHAR(14), emp.CNPJ) AS cnpj_rev, ");
            sb.AppendLine("    CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_rev ");
            sb.AppendLine(" FROM TAB_Empresas AS emp ");
            // Inner join, so a company whose CodCidades matches no row in TAB_Cidades yields an
            // empty result rather than a row with a null city.
            sb.AppendLine(" INNER JOIN TAB_Cidades AS cid ON emp.CodCidades = cid.Cod ");
            sb.AppendLine(" WHERE emp.Cod = " + codi_rev + "; ");

            return sb.ToString();
        }

        /// <summary>
        /// Returns one row per note item, or per item and lot when lots exist, for notes of the
        /// given company. Only rows whose product is in the FMC supplier CTE, whose product group
        /// classification is not 3, whose operation nature has IntegrarFMC = 1 and whose sale date
        /// falls in the range are included.
        /// </summary>
        public static string Invoice(string codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            codi_rev = SomenteDigitos(codi_rev);

            var sb = new StringBuilder();

            // The helper's text must define CTE_ProdutosFornecedores with CodProdutos and
            // CodClientes columns, since the join and codi_fab below read those names.
            sb.AppendLine(" WITH " + ImplantaHelper.RetornaCTEProdutosFornecedores(TipoFornecedorAgrotoxico.FMC));
            sb.AppendLine(" SELECT ");
            // codi_ven is the note's own key, so one note repeats on each of its item or lot rows.
            sb.AppendLine("    CONVERT(varchar(max), CONVERT(varchar, nt.Cod)) as codi_ven, ");
            sb.AppendLine("    CONVERT(varchar(20), nt.CodEmpresas) as codi_rev, ");
            sb.AppendLine("    CONVERT(varchar(max), CTE_ProdutosFornecedores.CodClientes) as codi_fab, ");
            sb.AppendLine("    CONVERT(varchar(2), nt.Modelo) as modl_ven, ");
            sb.AppendLine("    CONVERT(varchar(20), nt.NumeroNota) as nume_ven, ");
            sb.AppendLine("    CONVERT(varchar(20), nt.Serie) as seri_ven, ");
            sb.AppendLine("    CONVERT(VARCHAR(44), nt.NFeID) AS chav_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(1), nat.FinalidadeNFe) AS fina_ven,");
            // Reads the date picked by the OUTER APPLY below, so the reported date and the
            // date-range filter use the same value.
            sb.AppendLine("    CONVERT(DATE, oa_data_ven.data_ven, 126) as data_ven, ");
            // Both columns carry the item CFOP with dots removed, so "5.102" becomes "5102";
            // cfop_ven is cut to 4 characters while oper_ven keeps up to 20.
            sb.AppendLine("    CONVERT(VARCHAR(20), REPLACE(it.CFOP, '.', '')) AS oper_ven, ");
            sb.AppendLine("    CONVERT(VARCHAR(4), REPLACE(it.CFOP, '.', '')) AS cfop_ven, ");
            sb.AppendLine("    CONVERT(VARCHAR(60), nat.Descricao) AS desc_opr, ");
            // Notes with Situacao 'N' are reported as 'A', and every other situation as 'C'. Other
            // situations therefore stay in the export instead of being filtered out.
            sb.AppendLine("    CONVERT(VARCHAR(1), CASE nt.Situacao WHEN 'N' ");
            sb.AppendLine("                            THEN CONVERT(VARCHAR(1), 'A') ");
            sb.AppendLine("                            ELSE CONVERT(VARCHAR(1), 'C') ");
            sb.AppendLine("                        END) AS stat_ven, ");
            sb.AppendLine("    CONVERT(DATE, ");
            // Takes the latest payment date of the note and falls back to the emission date when
            // the note has no payment row.
            sb.AppendLine("        ISNULL((SELECT TOP 1 data FROM TAB_NotasFormasPagamento pag WHERE pag.CodNotas = nt.Cod ORDER BY data DESC), ");
            sb.AppendLine("        nt.DataEmissao), 126) ");
            sb.AppendLine("    AS datv_ven, ");
            // Operation nature Tipo 0 maps to 'E' and any other Tipo maps to 'S'.
            sb.AppendLine("    CONVERT(VARCHAR(1), CASE nat.Tipo WHEN 0 ");
            sb.AppendLine("                            THEN CONVERT(VARCHAR(1), 'E') ");
            sb.AppendLine("                            ELSE CONVERT(VARCHAR(1), 'S') ");
            sb.AppendLine("                        END) AS sina_opr, ");
            sb.AppendLine("    CONVERT(VARCHAR(20), nt.CodClientes) AS codi_cli, ");
            sb.AppendLine("    CONVERT(VARCHAR(14), cli.CNPJ) AS cnpj_cli, ");
            sb.AppendLine("    CONVERT(VARCHAR(65), cli.Descricao) AS nome_cli, ");
            // The CEP is sent without its dash, so "12345-678" becomes "12345678".
            sb.AppendLine("    CONVERT(VARCHAR(9), REPLACE(cli.CEP, '-', '')) AS cepc_cli, ");
            sb.AppendLine("    CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_cli, ");
            sb.AppendLine("    CONVERT(VARCHAR(MAX), it.CodProdutos) AS codi_pro, ");
            sb.AppendLine("    CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro, ");
            sb.AppendLine("    CONVERT(VARCHAR(8), prod.NCM) AS ncmp_pro, ");
            sb.AppendLine("    CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro, ");
            // Returns one barcode per product, or null when the product has none.
            sb.AppendLine("    CONVERT(VARCHAR(14), (SELECT TOP 1 br.CodigoBarra ");
            sb.AppendLine("                          FROM TAB_ProdutosCodigoBarra br ");
            sb.AppendLine("                          WHERE br.CodProdutos = it.CodProdutos)) AS barr_pro, ");
            // These three columns are always sent as typed nulls so the result keeps the full
            // column layout.
            sb.AppendLine("    CONVERT(VARCHAR(15), NULL) AS codi_cul, ");
            sb.AppendLine("    CONVERT(VARCHAR(60), NULL) AS desc_cul, ");
            sb.AppendLine("    CONVERT(VARCHAR(15), NULL) AS cind_pro, ");
            // The subquery turns a missing lot into '', and NULLIF turns that back into null for
            // items without lots.
            sb.AppendLine("    CONVERT(VARCHAR(20), NULLIF(it.Lote, '')) AS lote_ivn, ");
            sb.AppendLine("    CONVERT(NUMERIC(18, 4), it.ValorTotal) AS pbru_ivn, ");
            sb.AppendLine("    CONVERT(NUMERIC(18, 4), it.ValorLiquido) AS pliq_ivn, ");
            sb.AppendLine("    CONVERT(NUMERIC(18, 3), it.QuantidadeLiquida) AS qtde_ivn, ");
            sb.AppendLine("    CONVERT(VARCHAR(20), nt.CodVendedor) AS codi_ved, ");
            sb.AppendLine("    CONVERT(VARCHAR(60), NULLIF(fun.Descricao, '')) AS nome_ved, ");
            // Uses the city of the note's delivery address when that address has a city code above
            // zero, and otherwise the client's registered city.
            sb.AppendLine("    CONVERT(VARCHAR(7), CASE WHEN ISNULL(cliEnd.CodCidades, 0) > 0 ");
            sb.AppendLine("                            THEN cidEnd.CodCidadeIBGE ");
            sb.AppendLine("                            ELSE cid.CodCidadeIBGE ");
            sb.AppendLine("                        END) AS muni_ivn ");
            sb.AppendLine(" FROM TAB_Notas nt ");
            // Splits each note item into one row per lot from TAB_NotasItensLote, or one row when
            // the item has no lot. Each row's quantity and money are prorated by the lot's share
            // of the item quantity.
            sb.AppendLine(" INNER JOIN (SELECT it.CodNotas, ");
            sb.AppendLine("                   it.CodProdutos, ");
            sb.AppendLine("                   ISNULL(it.CodPedidos, 0) AS CodPedidos, ");
            sb.AppendLine("                   it.CFOP, ");
            sb.AppendLine("                   it.ValorICM AS ValorICM_Item, ");
            // ICMS is prorated by lot quantity over item quantity: an item with ICMS 5.00 and
            // quantity 10 split into lots of 4 and 6 gives 2.00 and 3.00.
            sb.AppendLine("                   SUM(CASE WHEN itl.Quantidade IS NULL ");
            sb.AppendLine("                             THEN it.ValorICM ");
            sb.AppendLine("                             ELSE it.ValorICM * (itl.Quantidade / it.QuantidadeLiquida) ");
            sb.AppendLine("                   END) AS ValorICM, ");
            sb.AppendLine("                   ISNULL(itl.Lote, '') AS Lote, ");
            // Takes the lot quantity when a lot row exists, or else the item quantity, with 1 when
            // that is null.
            sb.AppendLine("                   SUM(CASE WHEN itl.Quantidade IS NULL ");
            sb.AppendLine("                             THEN ISNULL(it.QuantidadeLiquida, 1) ");
            sb.AppendLine("                             ELSE ISNULL(itl.Quantidade, 0) ");
            sb.AppendLine("                   END) AS QuantidadeLiquida, ");
            // Gross value is unit price times the row quantity computed the same way, so unit 5.00
            // on a lot of 4 gives 20.00.
            sb.AppendLine("                   SUM(ISNULL(it.ValorUnitario, 0) * ");
            sb.AppendLine("                       CASE WHEN itl.Quantidade IS NULL ");
            sb.AppendLine("                             THEN ISNULL(it.QuantidadeLiquida, 1) ");
            sb.AppendLine("                             ELSE ISNULL(itl.Quantidade, 1) ");
            sb.AppendLine("                       END) AS ValorTotal, ");
            // Net value is gross plus expenses, freight, ST, IPI and surcharge, minus discount and
            // rebate. For example, 50.00 + 3.00 freight − 2.00 discount = 51.00. A lot row takes
            // these charges in its share of the item quantity, as the ICMS.
            sb.AppendLine("                   SUM((ISNULL(it.ValorDespesas, 0) + ");
            sb.AppendLine("                       ISNULL(it.ValorFrete, 0) + ");
            sb.AppendLine("                       ISNULL(it.ValorSubstituicaoTributaria, 0) + ");
            sb.AppendLine("                       ISNULL(it.ValorIPI, 0) + ");
            sb.AppendLine("                       ISNULL(it.ValorAcrescimo, 0) - ");
            sb.AppendLine("                       ISNULL(it.ValorDesconto, 0) - ");
            sb.AppendLine("                       ISNULL(it.ValorAbatimento, 0)) * ");
            sb.AppendLine("                       CASE WHEN itl.Quantidade IS NULL ");
            sb.AppendLine("                             THEN 1 ");
            sb.AppendLine("                             ELSE itl.Quantidade / it.QuantidadeLiquida ");
            sb.AppendLine("                       END + ");
            sb.AppendLine("                       (ISNULL(it.ValorUnitario, 0) * ");
            sb.AppendLine("                        CASE WHEN itl.Quantidade IS NULL ");
            sb.AppendLine("                              THEN ISNULL(it.QuantidadeLiquida, 1) ");
            sb.AppendLine("                              ELSE ISNULL(itl.Quantidade, 1) ");
            sb.AppendLine("                        END)) AS ValorLiquido ");
            sb.AppendLine("            FROM TAB_NotasItens it ");
            // Left join keeps items that have no lot rows; for those, itl.Quantidade is null,
            // which selects the non-lot branch of each CASE above.
            sb.AppendLine("            LEFT JOIN TAB_NotasItensLote itl ON itl.CodNotasItens = it.Cod ");
            sb.AppendLine("            INNER JOIN TAB_Produtos prod ON prod.Cod = it.CodProdutos ");
            // Grouping by it.Cod together with the lot keeps one row per item and lot, even when a
            // note has the same product on two items.
            sb.AppendLine("            GROUP BY it.Cod, it.CodProdutos, it.CodNotas, it.CFOP, ISNULL(it.CodPedidos, 0), ISNULL(itl.Lote, ''), it.ValorICM ");
            sb.AppendLine("           ) it ON it.CodNotas = nt.Cod ");
            // Inner join limits the export to products present in the supplier CTE and supplies
            // their codi_fab.
            sb.AppendLine(" INNER JOIN CTE_ProdutosFornecedores ON it.CodProdutos = CTE_ProdutosFornecedores.CodProdutos ");
            sb.AppendLine(" INNER JOIN TAB_NaturezaOperacao nat ON nt.CodNaturezaOperacao = nat.Cod ");
            sb.AppendLine(" INNER JOIN TAB_Clientes cli ON nt.CodClientes = cli.Cod ");
            sb.AppendLine(" INNER JOIN TAB_Produtos prod ON it.CodProdutos = prod.Cod ");
            sb.AppendLine(" INNER JOIN TAB_ProdutosGrupos grp ON prod.CodProdutosGrupos = grp.Cod ");
            sb.AppendLine(" INNER JOIN TAB_Empresas emp ON nt.CodEmpresas = emp.Cod ");
            // Client city is required, so a client without a matching city drops all of its note
            // rows.
            sb.AppendLine(" INNER JOIN TAB_Cidades cid ON cli.CodCidades = cid.Cod ");
            // These joins are optional: a missing delivery address, inscription or vendor leaves
            // their columns null instead of dropping the row.
            sb.AppendLine(" LEFT JOIN TAB_ClientesEnderecos cliEnd ON nt.CodClientesEnderecos = cliEnd.Cod ");
            sb.AppendLine(" LEFT JOIN TAB_Cidades cidEnd ON cliEnd.CodCidades = cidEnd.Cod ");
            sb.AppendLine(" LEFT JOIN TAB_ClientesInscricoes cliIns ON nt.CodClientesInscricoes = cliIns.Cod ");
            sb.AppendLine(" LEFT JOIN TAB_Funcionarios fun ON nt.CodVendedor = fun.Cod ");
            // Works out the sale date once per note: DataEmissaoOriginal when it has a value,
            // otherwise DataEmissao.
            sb.AppendLine(" OUTER APPLY ( ");
            sb.AppendLine("    SELECT CASE WHEN ISNULL(nt.DataEmissaoOriginal, '') = '' ");
            sb.AppendLine("                    THEN nt.DataEmissao ");
            sb.AppendLine("                    ELSE nt.DataEmissaoOriginal ");
            sb.AppendLine("           END AS data_ven ");
            sb.AppendLine("    FROM TAB_Notas AS nt2 ");
            sb.AppendLine("    WHERE nt.Cod = nt2.Cod ");
            sb.AppendLine(" ) AS oa_data_ven ");
            // Filters that decide which rows are exported: company, product group classification
            // not 3, and natures with IntegrarFMC = 1.
            sb.AppendLine(" WHERE nt.CodEmpresas = " + codi_rev + " ");
            sb.AppendLine("    AND ISNULL(grp.Classificacao, 0) <> 3 ");
            sb.AppendLine("    AND nat.IntegrarFMC = 1 ");
            // CONVERT style 103 reads the text as dd/mm/yyyy, so FormatHelper.Data must produce
            // that form for both bounds; both ends are inclusive.
            sb.AppendLine("   AND oa_data_ven.data_ven >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            sb.AppendLine("   AND oa_data_ven.data_ven <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            sb.AppendLine(" ORDER BY ");
            sb.AppendLine("    data_ven, ");
            sb.AppendLine("    nume_ven; ");

            return sb.ToString();
        }

        /// <summary>
        /// Returns one stock row per product, lot and day for the company, for every date the
        /// CTE_Datas rows place inside the requested range. Each row holds the balance and cost as
        /// of that day.
        /// </summary>
        public static string Stock(string codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            codi_rev = SomenteDigitos(codi_rev);

            var sb = new StringBuilder();

            // Append rather than AppendLine is enough here because the next fragment starts with a
            // space. RetornaCTEStock must define CTE_Datas, CTE_ProdutosFornecedores and
            // CTE_Disponivel, and it receives the company code as well.
            sb.Append(" WITH " + ImplantaHelper.RetornaCTEStock(codi_rev, TipoFornecedorAgrotoxico.FMC));

            // The outer query sums qtde_pro over rows that agree on every other column, merging
            // them into one row per product, lot and day.
            sb.AppendLine(" SELECT codi_rev, codi_fab, codi_pro, desc_pro, ncmp_pro, unid_pro, barr_pro, cind_pro, date_pro, ");
            sb.AppendLine("        lote_pro, dven_pro, SUM(qtde_pro) AS qtde_pro, qtdi_pro, qtdt_pro, pest_pro ");
            sb.AppendLine(" FROM ");
            sb.AppendLine(" ( ");
            sb.AppendLine("    SELECT * FROM ");
            // DISTINCT removes the duplicates created by joining every Kardex movement of a lot,
            // because the OUTER APPLY gives those rows identical values.
            sb.AppendLine("    (SELECT DISTINCT ");
            sb.AppendLine("            CONVERT(VARCHAR(20), kar.CodEmpresas) AS codi_rev, ");
            sb.AppendLine("            CONVERT(VARCHAR(MAX), prod.CodClientes) AS codi_fab, ");
            sb.AppendLine("            CONVERT(VARCHAR(MAX), prod.CodProdutos) AS codi_pro, ");
            sb.AppendLine("            CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro, ");
            sb.AppendLine("            CONVERT(VARCHAR(8), prod.NCM) AS ncmp_pro, ");
            sb.AppendLine("            CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro, ");
            sb.AppendLine("            CONVERT(VARCHAR(14), (SELECT TOP 1 br.CodigoBarra ");
            sb.AppendLine("                                  FROM TAB_ProdutosCodigoBarra br ");
            sb.AppendLine("                                  WHERE br.CodProdutos = prod.CodProdutos ");
            sb.AppendLine("            )) AS barr_pro, ");
            sb.AppendLine("            CONVERT(VARCHAR(15), NULL) AS cind_pro, ");
            // Each row is stamped with the CTE date it was computed for, and the outer date filter
            // acts on this value.
            sb.AppendLine("            CONVERT(DATE, CTE_Datas.DataAtual) AS date_pro, ");
            sb.AppendLine("            CONVERT(VARCHAR(20), NULLIF(kar.Lote, '')) AS lote_pro, ");
            sb.AppendLine("            CONVERT(DATE, l.Validade) AS dven_pro, ");
            // Balance and cost come from the Kardex row chosen in the OUTER APPLY, and become 0
            // when no movement exists up to that date.
            sb.AppendLine("            CONVERT(NUMERIC(18,3), ISNULL((oa.EstoqueAtual), 0)) AS qtde_pro, ");
            sb.AppendLine("            CONVERT(NUMERIC(18,3), ISNULL(disp.Disponivel, 0)) AS qtdi_pro, ");
            // This column is always sent as zero.
            sb.AppendLine("            CONVERT(NUMERIC(18,3), 0) AS qtdt_pro, ");
            sb.AppendLine("            CONVERT(NUMERIC(18,3), ISNULL(oa.Custo, 0)) AS pest_pro ");
            sb.AppendLine("    FROM CTE_Datas ");
            // The cross join pairs every date with every supplier product, and the joins that
            // follow then keep only products with availability and Kardex rows for the same
            // company.
            sb.AppendLine("    CROSS JOIN CTE_ProdutosFornecedores AS prod ");
            sb.AppendLine("    INNER JOIN CTE_Disponivel disp ON disp.CodProdutos = prod.CodProdutos AND disp.CodEmpresas = prod.CodEmpresas ");
            sb.AppendLine("    INNER JOIN TAB_Kardex kar ON kar.CodProdutos = prod.CodProdutos AND kar.CodEmpresas = prod.CodEmpresas ");
            sb.AppendLine("    INNER JOIN TAB_ProdutosGrupos grp ON prod.CodProdutosGrupos = grp.Cod ");
            // Left join keeps lots without a detail row, and their expiry date (dven_pro) is then
            // null.
            sb.AppendLine("    LEFT JOIN TAB_ProdutosLotesDetalhes l ON prod.CodProdutos = l.CodProdutos AND l.Lote = kar.Lote AND l.CodEmpresas = kar.CodEmpresas ");
            // Picks the latest Kardex movement on or before the row's date for the same product,
            // lot, company and stock type, giving the balance at that day.
            sb.AppendLine("    OUTER APPLY ( ");
            sb.AppendLine("        SELECT TOP 1 ");
            sb.AppendLine("               k1.EstoqueAtual, ");
            sb.AppendLine("               k1.Custo ");
            sb.AppendLine("        FROM TAB_Kardex k1 ");
            sb.AppendLine("        WHERE k1.CodProdutos = kar.CodProdutos ");
            // Null lots are matched to each other explicitly, since an equality test never matches
            // two nulls.
            sb.AppendLine("        AND (k1.Lote = kar.Lote OR (k1.Lote IS NULL AND kar.Lote IS NULL)) ");
            sb.AppendLine("        AND k1.CodEmpresas = kar.CodEmpresas ");
            sb.AppendLine("        AND k1.TipoEstoque = kar.TipoEstoque ");
            sb.AppendLine("        AND k1.Data <= CTE_Datas.DataAtual ");
            // The highest Cod wins first, so the order of movement keys decides the balance; Data
            // only breaks ties.
            sb.AppendLine("        ORDER BY k1.Cod DESC, k1.Data DESC ");
            sb.AppendLine("    ) AS oa ");
            // Only Kardex rows of stock type 1 enter the export.
            sb.AppendLine("    WHERE kar.TipoEstoque = 1 ");
            sb.AppendLine("    AND ISNULL(grp.Classificacao, 0) <> 3 ");
            sb.AppendLine("    ) AS Dados ");
            sb.AppendLine(" ) tb ");
            // The company and date filters are applied outside the derived table, after the
            // per-date rows are built.
            sb.AppendLine(" WHERE codi_rev = " + codi_rev + " ");
            sb.AppendLine(" AND date_pro >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            sb.AppendLine(" AND date_pro <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            sb.AppendLine(" GROUP BY codi_rev, codi_fab, codi_pro, desc_pro, ncmp_pro, unid_pro, barr_pro, cind_pro, date_pro, ");
            sb.AppendLine("          lote_pro, dven_pro, qtdi_pro, qtdt_pro, pest_pro ");
            sb.AppendLine(" ORDER BY ");
            sb.AppendLine("    date_pro, ");
            sb.AppendLine("    codi_pro ");
            // Lifts SQL Server's default limit of 100 recursion levels for the statement; without
            // it a recursive CTE that goes deeper stops the query with an error.
            sb.AppendLine(" OPTION (MAXRECURSION 0); ");

            return sb.ToString();
        }

        /// <summary>
        /// Returns monthly totals for the company's notes with situation 'N' and a nature with
        /// IntegrarFMC = 1. Totals are grouped by year, month, CFOP, operation description, NCM and
        /// E/S sign, and each group splits value and quantity into two sets of columns by note
        /// recipient.
        /// </summary>
        public static string Billing(string codi_rev, DateTime? dataInicial, DateTime? dataFinal)
        {
            codi_rev = SomenteDigitos(codi_rev);

            var sb = new StringBuilder();

            sb.AppendLine(" SELECT");
            sb.AppendLine("    CONVERT(VARCHAR(20), codi_rev) AS codi_rev, ");
            sb.AppendLine("    CONVERT(INTEGER, ano_ven) AS ano_ven, ");
            sb.AppendLine("    CONVERT(INTEGER, mes_ven) AS mes_ven, ");
            sb.AppendLine("    CONVERT(VARCHAR(20), CFOP) AS oper_ven, ");
            sb.AppendLine("    CONVERT(VARCHAR(4), CFOP) AS cfop_ven, ");
            sb.AppendLine("    CONVERT(VARCHAR(60), desc_opr) AS desc_opr, ");
            sb.AppendLine("    CONVERT(VARCHAR(8), ncmp_pro) AS ncmp_pro, ");
            sb.AppendLine("    CONVERT(VARCHAR(1), sina_opr) AS sina_opr, ");
            sb.AppendLine("    CONVERT(NUMERIC(18,4), SUM(valf_ven)) AS valf_ven, ");
            sb.AppendLine("    CONVERT(NUMERIC(18,3), SUM(volf_ven)) AS volf_ven, ");
            sb.AppendLine("    CONVERT(NUMERIC(18,4), SUM(volu_ven)) AS volu_ven, ");
            sb.AppendLine("    CONVERT(NUMERIC(18,3), SUM(volr_ven)) AS volr_ven ");
            sb.AppendLine(" FROM ( ");
            sb.AppendLine("    SELECT ");
            sb.AppendLine("        nt.CodEmpresas AS codi_rev, ");
            // Unlike Invoice, the month and the range filter use DataEmissao itself.
            sb.AppendLine("        YEAR(nt.DataEmissao) AS ano_ven, ");
            sb.AppendLine("        MONTH(nt.DataEmissao) AS mes_ven, ");
            sb.AppendLine("        REPLACE(it.CFOP, '.', '') AS CFOP, ");
            // The description comes from the CFOP integration setting when it is filled. Otherwise
            // it is the nature's Agrupamento when not empty, and otherwise the nature's Descricao,
            // cut to 60 characters.
            sb.AppendLine("        CASE WHEN ISNULL(cfCfop.DescricaoOperacao, '') != '' ");
            sb.AppendLine("            THEN cfCfop.DescricaoOperacao ");
            sb.AppendLine("            ELSE CONVERT(VARCHAR(60), ISNULL(NULLIF(nat.Agrupamento, ''), nat.Descricao)) ");
            sb.AppendLine("        END AS desc_opr, ");
            sb.AppendLine("        CONVERT(VARCHAR(8), prod.NCM) AS ncmp_pro, ");
            sb.AppendLine("        CASE nat.Tipo WHEN 0 ");
            sb.AppendLine("            THEN CONVERT(VARCHAR(1), 'E') ");
            sb.AppendLine("            ELSE CONVERT(VARCHAR(1), 'S') ");
            sb.AppendLine("        END AS sina_opr, ");
            // valf_ven and volf_ven count only notes with situation 'N' whose client has
            // tipoPessoa 1 and a CNPJ equal to the CNPJ of any company in TAB_Empresas. All other
            // notes count as zero here.
            sb.AppendLine("        CASE ");
            sb.AppendLine("            WHEN (it.codnotas IN ( ");
            sb.AppendLine("                SELECT nt1.Cod ");
            sb.AppendLine("                FROM tab_notas nt1 ");
            sb.AppendLine("                INNER JOIN TAB_Clientes cli ON nt1.CodClientes = cli.Cod ");
            sb.AppendLine("                WHERE cli.CNPJ IN (SELECT CNPJ FROM TAB_Empresas) ");
            sb.AppendLine("                AND nt1.situacao = 'N' ");
            sb.AppendLine("                AND cli.tipoPessoa = 1 ");
            sb.AppendLine("            )) ");
            // The item value is unit price times quantity plus expenses, freight, ST, IPI and
            // surcharge, minus discount. For example, 10.00 × 3 + 2.00 freight − 1.00 discount =
            // 31.00.
            sb.AppendLine("            THEN ISNULL( ");
            sb.AppendLine("                ISNULL(it.ValorDespesas, 0) ");
            sb.AppendLine("                + ISNULL(it.ValorFrete, 0) ");
            sb.AppendLine("                + ISNULL(it.ValorSubstituicaoTributaria, 0) ");
            sb.AppendLine("                + ISNULL(it.ValorIPI, 0) ");
            sb.AppendLine("                + ISNULL(it.ValorAcrescimo, 0) ");
            sb.AppendLine("                - ISNULL(it.ValorDesconto, 0) ");
            sb.AppendLine("                + (ISNULL(it.ValorUnitario, 0) * ISNULL(it.QuantidadeLiquida, 1)), ");
            sb.AppendLine("            0) ");
            sb.AppendLine("            ELSE 0 ");
            sb.AppendLine("        END AS valf_ven, ");
            // Sums the item quantity, or 1 when it is null, for the same set of notes as valf_ven.
            sb.AppendLine("        CASE ");
            sb.AppendLine("            WHEN (it.codnotas IN ( ");
            sb.AppendLine("                SELECT nt1.Cod ");
            sb.AppendLine("                FROM tab_notas nt1 ");
            sb.AppendLine("                INNER JOIN TAB_Clientes cli ON nt1.CodClientes = cli.Cod ");
            sb.AppendLine("                WHERE cli.CNPJ IN (SELECT CNPJ FROM TAB_Empresas) ");
            sb.AppendLine("                AND nt1.situacao = 'N' ");
            sb.AppendLine("                AND cli.tipoPessoa = 1 ");
            sb.AppendLine("            )) ");
            sb.AppendLine("            THEN ISNULL(it.QuantidadeLiquida, 1) ");
            sb.AppendLine("            ELSE 0 ");
            sb.AppendLine("        END AS volf_ven, ");
            // volu_ven and volr_ven are the complement: the same value and quantity formulas for
            // notes outside that set, so every item falls in exactly one pair.
            sb.AppendLine("        CASE ");
            sb.AppendLine("            WHEN (it.codnotas NOT IN ( ");
            sb.AppendLine("                SELECT nt1.Cod ");
            sb.AppendLine("                FROM tab_notas nt1 ");
            sb.AppendLine("                INNER JOIN TAB_Clientes cli ON nt1.CodClientes = cli.Cod ");
            sb.AppendLine("                WHERE cli.CNPJ IN (SELECT CNPJ FROM TAB_Empresas) ");
            sb.AppendLine("                AND nt1.situacao = 'N' ");
            sb.AppendLine("                AND cli.tipoPessoa = 1 ");
            sb.AppendLine("            )) ");
            sb.AppendLine("            THEN ISNULL( ");
            sb.AppendLine("                ISNULL(it.ValorDespesas, 0) ");
            sb.AppendLine("                + ISNULL(it.ValorFrete, 0) ");
            sb.AppendLine("                + ISNULL(it.ValorSubstituicaoTributaria, 0) ");
            sb.AppendLine("                + ISNULL(it.ValorIPI, 0) ");
            sb.AppendLine("                + ISNULL(it.ValorAcrescimo, 0) ");
            sb.AppendLine("                - ISNULL(it.ValorDesconto, 0) ");
            sb.AppendLine("                + (ISNULL(it.ValorUnitario, 0) * ISNULL(it.QuantidadeLiquida, 1)), ");
            sb.AppendLine("            0) ");
            sb.AppendLine("            ELSE 0 ");
            sb.AppendLine("        END AS volu_ven, ");
            sb.AppendLine("        CASE ");
            sb.AppendLine("            WHEN (it.codnotas NOT IN ( ");
            sb.AppendLine("                SELECT nt1.Cod ");
            sb.AppendLine("                FROM tab_notas nt1 ");
            sb.AppendLine("                INNER JOIN TAB_Clientes cli ON nt1.CodClientes = cli.Cod ");
            sb.AppendLine("                WHERE cli.CNPJ IN (SELECT CNPJ FROM TAB_Empresas) ");
            sb.AppendLine("                AND nt1.situacao = 'N' ");
            sb.AppendLine("                AND cli.tipoPessoa = 1 ");
            sb.AppendLine("            )) ");
            sb.AppendLine("            THEN ISNULL(it.QuantidadeLiquida, 1) ");
            sb.AppendLine("            ELSE 0 ");
            sb.AppendLine("        END AS volr_ven ");
            sb.AppendLine("    FROM TAB_Notas nt ");
            sb.AppendLine("    INNER JOIN TAB_NotasItens it ON it.CodNotas = nt.Cod ");
            sb.AppendLine("    INNER JOIN TAB_Produtos prod ON prod.Cod = it.CodProdutos ");
            sb.AppendLine("    INNER JOIN TAB_ProdutosGrupos grp ON prod.CodProdutosGrupos = grp.Cod ");
            sb.AppendLine("    INNER JOIN TAB_NaturezaOperacao nat ON nt.CodNaturezaOperacao = nat.Cod ");
            // The join compares the CFOP as stored, with its dots, while the output column has
            // them removed.
            sb.AppendLine("    LEFT JOIN TAB_ConfiguracaoIntegracaoCFOPViews cfCfop ON it.CFOP = cfCfop.CFOP ");
            sb.AppendLine("    WHERE ");
            // Only notes with situation 'N' are summed, so notes in any other situation never
            // reach the totals.
            sb.AppendLine("        nt.Situacao = 'N' ");
            sb.AppendLine("        AND nat.IntegrarFMC = 1 ");
            sb.AppendLine("        AND nt.DataEmissao >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103) ");
            sb.AppendLine("        AND nt.DataEmissao <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103) ");
            sb.AppendLine("        AND nt.CodEmpresas = " + codi_rev + " ");
            sb.AppendLine(" ) AS Dados ");
            // Grouping includes the description and sign, so one CFOP can give several rows in a
            // month when items differ in nature or NCM.
            sb.AppendLine(" GROUP BY ");
            sb.AppendLine("    codi_rev, ");
            sb.AppendLine("    ano_ven, ");
            sb.AppendLine("    mes_ven, ");
            sb.AppendLine("    CFOP, ");
            sb.AppendLine("    desc_opr, ");
            sb.AppendLine("    ncmp_pro, ");
            sb.AppendLine("    sina_opr ");
            sb.AppendLine(" ORDER BY ");
            sb.AppendLine("    mes_ven, ");
            sb.AppendLine("    ano_ven; ");

            return sb.ToString();
        }

        /// <summary>
        /// Keeps only the ASCII digits 0 to 9 and passes null through unchanged. Every public
        /// method calls it before placing the company code in the SQL text.
        /// </summary>
        private static string SomenteDigitos(string valor)
        {
            if (valor == null)
                return null;

            // For example, "12-3a" gives "123", and a value with no digits at all gives an empty
            // string.
            return new string(valor.Where(c => c >= '0' && c <= '9').ToArray());
        }
    }
}
