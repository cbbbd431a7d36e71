/*
 * Builds SQL Server query text that exports dealer, invoice and stock data for the Ihara supplier
 * type. Nothing here runs a query: each public method only returns a string for a caller to
 * execute. Every method inserts the dealer code through CodigoSeguro, so only a parsed integer or
 * the literal NULL reaches the SQL text. Invoice and Stock open with " WITH " plus CTE text from
 * ImplantaHelper, and their SELECT bodies refer to CTE_ProdutosFornecedores, CTE_Datas and
 * CTE_Disponivel by name. Date bounds come from FormatHelper.Data and are parsed in SQL with style
 * 103, day/month/year.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Data.Entity;
using System.Data.SqlClient;
using System.Linq;
using System.Text;

namespace Jalritor.ERP.Dominio.Integracoes.Implanta
{
    /// <summary>
    /// Stateless: each method builds its own StringBuilder and nothing is shared, so calls can be
    /// made in any order.
    /// </summary>
    public static class Ihara
    {
        /// <summary>
        /// Distribuidor do sistema
        /// </summary>
        public static string Distributor(string codi_rev)
        {
            // Returns the code, name, CNPJ and seven-character IBGE city code of the company whose
            // Cod equals codi_rev. The inner join to TAB_Cidades drops a company whose city row is
            // missing.
            StringBuilder script = new StringBuilder();

            script.AppendLine(" SELECT ");
            script.AppendLine("     CONVERT(VARCHAR(20), emp.Cod) AS codi_rev, ");
            script.AppendLine("     CONVERT(VARCHAR(60), emp.RazaoSocial) AS raza_rev, ");
            script.AppendLine("     CONVERT(VARCHAR(14), emp.CNPJ) AS cnpj_rev, ");
            script.AppendLine("     CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_rev ");
            script.AppendLine(" FROM TAB_Empresas AS emp ");
            script.AppendLine(" INNER JOIN TAB_Cidades AS cid ON emp.CodCidades = cid.Cod ");
            // For "15" this gives "WHERE emp.Cod = 15;". For null or non-numeric input it gives "=
            // NULL", which matches no row under SQL Server's default ANSI_NULLS setting, so the
            // result is empty rather than an error.
            script.AppendLine(" WHERE emp.Cod = " + CodigoSeguro(codi_rev) + "; ");

            return script.ToString();
        }

        /// <summary>
        /// Invoice do sistema
        /// </summary>
        public static string Invoice(string codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            // Returns one row per invoice item, or one per lot when the item has lot rows. Rows
            // are limited to products in the Ihara supplier CTE, to the company codi_rev and to
            // the sale-date range.
            StringBuilder script = new StringBuilder();

            // Append adds no separator, so the SELECT on the next line follows the helper's CTE
            // text directly.
            script.Append(" WITH " + ImplantaHelper.RetornaCTEProdutosFornecedores(ModelERP.TipoFornecedorAgrotoxico.Ihara));

            // codi_ven is the note's internal Cod; the printed invoice number is nume_ven.
            script.AppendLine("SELECT CONVERT(VARCHAR(MAX), CONVERT(VARCHAR, nt.Cod)) AS codi_ven, ");
            script.AppendLine("       CONVERT(VARCHAR(20), nt.CodEmpresas) AS codi_rev, ");
            script.AppendLine("       CONVERT(VARCHAR(MAX), CTE_ProdutosFornecedores.CodClientes) AS codi_fab, ");
            script.AppendLine("       CONVERT(VARCHAR(2), nt.Modelo) AS modl_ven, ");
            script.AppendLine("       CONVERT(VARCHAR(20), nt.NumeroNota) AS nume_ven, ");
            script.AppendLine("       CONVERT(VARCHAR(20), nt.Serie) AS seri_ven, ");
            script.AppendLine("       CONVERT(VARCHAR(1), nat.FinalidadeNFe) AS fina_ven, ");
            script.AppendLine("       CONVERT(DATE, oa_data_ven.data_ven, 126) AS data_ven, ");
            // Dots are stripped from the CFOP, so "5.102" becomes "5102". cfop_ven keeps at most
            // four characters, while oper_ven allows twenty.
            script.AppendLine("       CONVERT(VARCHAR(20), REPLACE(it.CFOP, '.', '')) AS oper_ven, ");
            script.AppendLine("       CONVERT(VARCHAR(4), REPLACE(it.CFOP, '.', '')) AS cfop_ven, ");
            script.AppendLine("       CONVERT(VARCHAR(60), nat.Descricao) AS desc_opr, ");
            // Situacao 'N' maps to 'A'; any other value, NULL included, maps to 'C'.
            script.AppendLine("       CONVERT(VARCHAR(1), CASE nt.Situacao WHEN 'N' ");
            script.AppendLine("            THEN CONVERT(VARCHAR(1), 'A') ");
            script.AppendLine("            ELSE CONVERT(VARCHAR(1), 'C') ");
            script.AppendLine("       END) AS stat_ven, ");
            // Nature Tipo 0 maps to 'E'; anything else, NULL included, maps to 'S'.
            script.AppendLine("       CONVERT(VARCHAR(1), CASE nat.Tipo WHEN 0 ");
            script.AppendLine("           THEN CONVERT(VARCHAR(1), 'E') ");
            script.AppendLine("           ELSE CONVERT(VARCHAR(1), 'S') ");
            script.AppendLine("       END) AS sina_opr, ");
            script.AppendLine("       CONVERT(VARCHAR(20), nt.CodClientes) AS codi_cli, ");
            script.AppendLine("       CONVERT(VARCHAR(14), cli.CNPJ) AS cnpj_cli, ");
            script.AppendLine("       CONVERT(VARCHAR(65), cli.Descricao) AS nome_cli, ");
            script.AppendLine("       CONVERT(VARCHAR(9), cli.CEP) AS cepc_cli, ");
            script.AppendLine("       CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_cli, ");
            script.AppendLine("       CONVERT(CHAR(7), cli.CNAE) AS cnae_cli, ");
            script.AppendLine("       CONVERT(VARCHAR(MAX), it.CodProdutos) AS codi_pro, ");
            script.AppendLine("       CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro, ");
            script.AppendLine("       CONVERT(VARCHAR(8), prod.NCM) AS ncmp_pro, ");
            script.AppendLine("       CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro, ");
            script.AppendLine("       CONVERT(VARCHAR(14), (SELECT TOP 1 br.CodigoBarra ");
            script.AppendLine("                             FROM TAB_ProdutosCodigoBarra br ");
            script.AppendLine("                             WHERE br.CodProdutos = it.CodProdutos)) AS barr_pro, ");
            // cind_pro, codi_cul and desc_cul are typed NULL columns that keep the output layout
            // fixed.
            script.AppendLine("       CONVERT(VARCHAR(15), NULL) AS cind_pro, ");
            script.AppendLine("       CONVERT(VARCHAR(15), NULL) AS codi_cul, ");
            script.AppendLine("       CONVERT(VARCHAR(60), NULL) AS desc_cul, ");
            // NULLIF turns the empty lot that the subquery gives items without lot rows back into
            // NULL.
            script.AppendLine("       CONVERT(VARCHAR(20), NULLIF(it.Lote, '')) AS lote_ivn, ");
            script.AppendLine("       CONVERT(NUMERIC(18, 4), it.ValorTotal) AS pbru_ivn, ");
            script.AppendLine("       CONVERT(NUMERIC(18, 4), it.ValorLiquido) AS pliq_ivn, ");
            script.AppendLine("       CONVERT(NUMERIC(18, 3), it.QuantidadeLiquida) AS qtde_ivn, ");
            script.AppendLine("       CONVERT(VARCHAR(20), nt.CodVendedor) AS codi_ved, ");
            script.AppendLine("       CONVERT(VARCHAR(60), NULLIF(fun.Descricao, '')) AS nome_ved, ");
            // Uses the city of the note's delivery address when that address has a positive city
            // code, otherwise the client's registered city.
            script.AppendLine("       CONVERT(VARCHAR(7), CASE WHEN ISNULL(cliEnd.CodCidades, 0) > 0 ");
            script.AppendLine("                                THEN cidEnd.CodCidadeIBGE ");
            script.AppendLine("                                ELSE cid.CodCidadeIBGE ");
            script.AppendLine("                          END) AS muni_ivn ");
            script.AppendLine("FROM TAB_Notas nt ");
            // The LEFT JOIN to lot rows splits each item into one row per lot. Grouping by it.Cod
            // and the lot keeps items apart and sums any repeated rows of the same lot. Example:
            // an item with quantity 10, unit price 5 and ICMS 20, whose extras (expenses + freight
            // + ST + IPI + surcharge − discount − rebate) total 10, has lots A=4 and B=6. Lot A
            // gives quantity 4, ValorTotal 20, ValorICM 8 and ValorLiquido 10×4/10+20=24. Lot B
            // gives 6, 30, 12 and 36. With no lot rows the factor is 1 and the whole item is used.
            script.AppendLine("INNER JOIN (SELECT it.CodNotas, ");
            script.AppendLine("                   it.CodProdutos, ");
            script.AppendLine("                   ISNULL(it.CodPedidos, 0) AS CodPedidos, ");
            script.AppendLine("                   it.CFOP, ");
            script.AppendLine("                   it.ValorICM AS ValorICM_Item, ");
            script.AppendLine("                   SUM(CASE WHEN itl.Quantidade IS NULL ");
            script.AppendLine("                             THEN it.ValorICM ");
            script.AppendLine("                             ELSE it.ValorICM * (itl.Quantidade / it.QuantidadeLiquida) ");
            script.AppendLine("                   END) AS ValorICM, ");
            script.AppendLine("                   ISNULL(itl.Lote, '') AS Lote, ");
            script.AppendLine("                   SUM(CASE WHEN itl.Quantidade IS NULL ");
            // An item with no lot rows and a NULL quantity counts as quantity 1.
            script.AppendLine("                             THEN ISNULL(it.QuantidadeLiquida, 1) ");
            script.AppendLine("                             ELSE ISNULL(itl.Quantidade, 0) ");
            script.AppendLine("                   END) AS QuantidadeLiquida, ");
            script.AppendLine("                   SUM(ISNULL(it.ValorUnitario, 0) * ");
            script.AppendLine("                       CASE WHEN itl.Quantidade IS NULL ");
            script.AppendLine("                             THEN ISNULL(it.QuantidadeLiquida, 1) ");
            script.AppendLine("                             ELSE ISNULL(itl.Quantidade, 1) ");
            script.AppendLine("                       END) AS ValorTotal, ");
            script.AppendLine("                   SUM((ISNULL(it.ValorDespesas, 0) + ");
            script.AppendLine("                       ISNULL(it.ValorFrete, 0) + ");
            script.AppendLine("                       ISNULL(it.ValorSubstituicaoTributaria, 0) + ");
            script.AppendLine("                       ISNULL(it.ValorIPI, 0) + ");
            script.AppendLine("                       ISNULL(it.ValorAcrescimo, 0) - ");
            script.AppendLine("                       ISNULL(it.ValorDesconto, 0) - ");
            script.AppendLine("                       ISNULL(it.ValorAbatimento, 0)) * ");
            script.AppendLine("                       CASE WHEN itl.Quantidade IS NULL ");
            script.AppendLine("                             THEN 1 ");
            script.AppendLine("                             ELSE itl.Quantidade / it.QuantidadeLiquida ");
            script.AppendLine("                       END + ");
            script.AppendLine("                       (ISNULL(it.ValorUnitario, 0) * ");
            script.AppendLine("                        CASE WHEN itl.Quantidade IS NULL ");
            script.AppendLine("                              THEN ISNULL(it.QuantidadeLiquida, 1) ");
            script.AppendLine("                              ELSE ISNULL(itl.Quantidade, 1) ");
            script.AppendLine("                        END)) AS ValorLiquido ");
            script.AppendLine("            FROM TAB_NotasItens it ");
            script.AppendLine("            LEFT JOIN TAB_NotasItensLote itl ON itl.CodNotasItens = it.Cod ");
            script.AppendLine("            INNER JOIN TAB_Produtos prod ON prod.Cod = it.CodProdutos ");
            script.AppendLine("            GROUP BY it.Cod, it.CodProdutos, it.CodNotas, it.CFOP, ISNULL(it.CodPedidos, 0), ISNULL(itl.Lote, ''), it.ValorICM ");
            script.AppendLine("           ) it ON it.CodNotas = nt.Cod ");
            // This inner join keeps only items whose product is in the supplier CTE, and it
            // supplies codi_fab. A product listed more than once in the CTE repeats the item row.
            script.AppendLine("INNER JOIN CTE_ProdutosFornecedores ON it.CodProdutos = CTE_ProdutosFornecedores.CodProdutos ");
            script.AppendLine("INNER JOIN TAB_NaturezaOperacao nat ON nt.CodNaturezaOperacao = nat.Cod ");
            script.AppendLine("INNER JOIN TAB_Clientes cli ON nt.CodClientes = cli.Cod ");
            script.AppendLine("INNER JOIN TAB_Produtos prod ON it.CodProdutos = prod.Cod ");
            script.AppendLine("INNER JOIN TAB_ProdutosGrupos grp ON prod.CodProdutosGrupos = grp.Cod ");
            script.AppendLine("INNER JOIN TAB_Empresas emp ON nt.CodEmpresas = emp.Cod ");
            // The client's city is an inner join, so notes whose client has no city row are
            // dropped. The address, registration and seller joins below are LEFT joins and only
            // add data.
            script.AppendLine("INNER JOIN TAB_Cidades cid ON cli.CodCidades = cid.Cod ");
            script.AppendLine("LEFT JOIN TAB_ClientesEnderecos cliEnd ON nt.CodClientesEnderecos = cliEnd.Cod ");
            script.AppendLine("LEFT JOIN TAB_Cidades cidEnd ON cliEnd.CodCidades = cidEnd.Cod ");
            script.AppendLine("LEFT JOIN TAB_ClientesInscricoes cliIns ON nt.CodClientesInscricoes = cliIns.Cod ");
            script.AppendLine("LEFT JOIN TAB_Funcionarios fun ON nt.CodVendedor = fun.Cod ");
            // Picks DataEmissaoOriginal when it is neither NULL nor empty, otherwise DataEmissao.
            // The lookup on the same nt.Cod gives one date per row, which feeds the output, the
            // date filter and the ordering.
            script.AppendLine("OUTER APPLY ( ");
            script.AppendLine("    SELECT CASE WHEN ISNULL(nt.DataEmissaoOriginal, '') = '' THEN nt.DataEmissao ");
            script.AppendLine("                ELSE nt.DataEmissaoOriginal ");
            script.AppendLine("           END AS data_ven ");
            script.AppendLine("    FROM TAB_Notas AS nt2 ");
            script.AppendLine("    WHERE nt.Cod = nt2.Cod ");
            script.AppendLine(") AS oa_data_ven ");
            script.AppendLine("WHERE nt.CodEmpresas = " + CodigoSeguro(codi_rev) + " ");
            // ISNULL keeps groups with no classification; only classification 3 is excluded.
            script.AppendLine("  AND ISNULL(grp.Classificacao, 0) <> 3 ");
            // Only operation natures flagged IntegrarIhara are exported.
            script.AppendLine("  AND nat.IntegrarIhara = 1 ");
            // Style 103 reads dd/mm/yyyy, so the text from FormatHelper.Data has to be in that
            // form. Both range ends are inclusive.
            script.AppendLine(" AND oa_data_ven.data_ven >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            script.AppendLine(" AND oa_data_ven.data_ven <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            // ORDER BY may use the SELECT aliases; rows sort by sale date, then by invoice number
            // as text.
            script.AppendLine("    ORDER BY");
            script.AppendLine("        data_ven,");
            script.AppendLine("        nume_ven;");

            return script.ToString();
        }

        /// <summary>
        /// Estoque do sistema
        /// </summary>
        public static string Stock(string codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            // Returns stock rows per product, lot and date for the company codi_rev within the
            // date range. RetornaCTEStock receives the raw codi_rev string, not the CodigoSeguro
            // value.
            StringBuilder script = new StringBuilder();

            script.Append(" WITH " + ImplantaHelper.RetornaCTEStock(codi_rev, ModelERP.TipoFornecedorAgrotoxico.Ihara));

            // The outer query sums qtde_pro over rows that agree on every other column, after the
            // inner DISTINCT has already removed exact duplicates.
            script.AppendLine(" SELECT codi_rev, codi_fab, codi_pro, desc_pro, unid_pro, ncmp_pro, barr_pro, cind_pro, date_pro, ");
            script.AppendLine("        SUM(qtde_pro) AS qtde_pro, qtdi_pro, qtdt_pro, lote_pro, dven_pro, pest_pro ");
            script.AppendLine(" FROM ");
            script.AppendLine(" ( ");
            script.AppendLine("    SELECT * FROM ");
            // Each Kardex movement of a product and lot joins to every date and yields an
            // identical row. DISTINCT collapses these to one row per date, product and lot.
            script.AppendLine("    (SELECT DISTINCT ");
            script.AppendLine("            CONVERT(VARCHAR(20), kar.CodEmpresas) AS codi_rev, ");
            script.AppendLine("            CONVERT(VARCHAR(MAX), prod.CodClientes) AS codi_fab, ");
            script.AppendLine("            CONVERT(VARCHAR(MAX), prod.CodProdutos) AS codi_pro, ");
            script.AppendLine("            CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro, ");
            script.AppendLine("            CONVERT(VARCHAR(8), prod.NCM) AS ncmp_pro, ");
            script.AppendLine("            CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro, ");
            script.AppendLine("            CONVERT(VARCHAR(14), (SELECT TOP 1 br.CodigoBarra ");
            script.AppendLine("                                  FROM TAB_ProdutosCodigoBarra br ");
            script.AppendLine("                                  WHERE br.CodProdutos = prod.CodProdutos ");
            script.AppendLine("            )) AS barr_pro, ");
            script.AppendLine("            CONVERT(VARCHAR(15), NULL) AS cind_pro, ");
            script.AppendLine("            CONVERT(DATE, CTE_Datas.DataAtual) AS date_pro, ");
            script.AppendLine("            CONVERT(VARCHAR(20), NULLIF(kar.Lote, '')) AS lote_pro, ");
            script.AppendLine("            CONVERT(DATE, l.Validade) AS dven_pro, ");
            script.AppendLine("            CONVERT(NUMERIC(18,3), ISNULL((oa.EstoqueAtual), 0)) AS qtde_pro, ");
            script.AppendLine("            CONVERT(NUMERIC(18,3), ISNULL(disp.Disponivel, 0)) AS qtdi_pro, ");
            script.AppendLine("            CONVERT(NUMERIC(18,3), 0) AS qtdt_pro, ");
            script.AppendLine("            CONVERT(NUMERIC(18,3), ISNULL(oa.Custo, 0)) AS pest_pro ");
            script.AppendLine("    FROM CTE_Datas ");
            // The cross join pairs each date in CTE_Datas with each supplier product, so 3 dates
            // and 2 products give 6 rows before the other joins.
            script.AppendLine("    CROSS JOIN CTE_ProdutosFornecedores AS prod ");
            // The inner join drops products without a row in CTE_Disponivel for the same company;
            // qtdi_pro comes from it.
            script.AppendLine("    INNER JOIN CTE_Disponivel disp ON disp.CodProdutos = prod.CodProdutos AND disp.CodEmpresas = prod.CodEmpresas ");
            script.AppendLine("    INNER JOIN TAB_Kardex kar ON kar.CodProdutos = prod.CodProdutos AND kar.CodEmpresas = prod.CodEmpresas ");
            script.AppendLine("    INNER JOIN TAB_ProdutosGrupos grp ON prod.CodProdutosGrupos = grp.Cod ");
            // The expiry date comes from lot details matched on product, lot and company. Without
            // a match dven_pro is NULL, and a NULL lot never matches here because = fails on NULL.
            script.AppendLine("    LEFT JOIN TAB_ProdutosLotesDetalhes l ON prod.CodProdutos = l.CodProdutos AND l.Lote = kar.Lote AND l.CodEmpresas = kar.CodEmpresas ");
            // Finds the latest Kardex entry on or before each date for the same product, lot,
            // company and stock type, treating NULL lots as equal. Ordering by Cod first means the
            // highest entry code wins even over a later Data. When no entry exists before the
            // date, ISNULL makes qtde_pro and pest_pro 0.
            script.AppendLine("    OUTER APPLY ( ");
            script.AppendLine("        SELECT TOP 1 ");
            script.AppendLine("               k1.EstoqueAtual, ");
            script.AppendLine("               k1.Custo ");
            script.AppendLine("        FROM TAB_Kardex k1 ");
            script.AppendLine("        WHERE k1.CodProdutos = kar.CodProdutos ");
            script.AppendLine("        AND (k1.Lote = kar.Lote OR (k1.Lote IS NULL AND kar.Lote IS NULL)) ");
            script.AppendLine("        AND k1.CodEmpresas = kar.CodEmpresas ");
            script.AppendLine("        AND k1.TipoEstoque = kar.TipoEstoque ");
            script.AppendLine("        AND k1.Data <= CTE_Datas.DataAtual ");
            script.AppendLine("        ORDER BY k1.Cod DESC, k1.Data DESC ");
            script.AppendLine("    ) AS oa ");
            // Only stock type 1 movements drive the result, and the OUTER APPLY follows the same
            // type.
            script.AppendLine("    WHERE kar.TipoEstoque = 1 ");
            script.AppendLine("    AND ISNULL(grp.Classificacao, 0) <> 3 ");
            script.AppendLine("    ) AS Dados ");
            script.AppendLine(" ) tb ");
            // The company and date filters apply to rows already computed over every date and
            // product. A non-numeric codi_rev becomes NULL here and returns no rows.
            script.AppendLine(" WHERE codi_rev = " + CodigoSeguro(codi_rev) + " ");
            script.AppendLine(" AND date_pro >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            script.AppendLine(" AND date_pro <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            script.AppendLine(" GROUP BY codi_rev, codi_fab, codi_pro, desc_pro, unid_pro, ncmp_pro, barr_pro, cind_pro, date_pro, ");
            script.AppendLine("          qtdi_pro, lote_pro, dven_pro, qtdt_pro, pest_pro ");
            script.AppendLine("ORDER BY");
            script.AppendLine("    date_pro,");
            script.AppendLine("    codi_pro");
            // MAXRECURSION 0 removes SQL Server's default limit of 100 recursion levels for any
            // recursive CTE in the statement.
            script.AppendLine("OPTION (MAXRECURSION 0);");

            return script.ToString();
        }

        /// <summary>
        /// Turns codi_rev into text that SQL reads as an integer literal. TryParse accepts
        /// surrounding spaces, an optional sign and digits within long range, so "0042" becomes
        /// "42". Null, empty, "12a" or a value beyond long's range gives "NULL".
        /// </summary>
        private static string CodigoSeguro(string codi_rev)
        {
            long codigo;
            return long.TryParse(codi_rev, out codigo) ? codigo.ToString() : "NULL";
        }
    }
}
