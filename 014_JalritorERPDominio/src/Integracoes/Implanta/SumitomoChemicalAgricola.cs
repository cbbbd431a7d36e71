/*
 * Builds the text of T-SQL queries that export one company's record, its invoice item lines and
 * its daily stock balances for products tied to TipoFornecedorAgrotoxico.SumitomoChemicalAgricola;
 * nothing here runs them, and the caller executes the returned string. Each method appends
 * fragments to a StringBuilder and returns it, with no shared state between calls. Invoice and
 * Stock start with a WITH clause from ImplantaHelper that defines the CTEs their SELECT refers to,
 * such as CTE_ProdutosFornecedores, CTE_Datas and CTE_Disponivel. The company code is passed
 * through CodigoSeguro before being concatenated. The dates come from FormatHelper.Data inside
 * CONVERT style 103, which reads dd/mm/yyyy.
 */
using Evvavex.Util;
using System;
using System.Text;

using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Integracoes.Implanta
{
    public static class SumitomoChemicalAgricola
    {
        #region Distributor

        /// <summary>
        /// Returns a one-row query for the company whose Cod equals codi_rev, with its city's IBGE
        /// code taken through the city join. A non-numeric or null codi_rev becomes the literal
        /// NULL, and under standard ANSI_NULLS behavior the WHERE then matches no row.
        /// </summary>
        public static String Distributor(String codi_rev)
        {
            StringBuilder message = new StringBuilder();

            // Append leaves no line break here, so the leading and trailing spaces of each
            // fragment are what keep the tokens apart.
            message.Append(" SELECT ");
            message.AppendLine(" CONVERT(VARCHAR(20), emp.Cod) AS codi_rev, ");
            message.AppendLine(" CONVERT(VARCHAR(60), emp.RazaoSocial) AS raza_rev, ");
            message.AppendLine(" CONVERT(VARCHAR(60), ISNULL(emp.Descricao, '')) AS fant_rev, ");
            message.AppendLine(" CONVERT(VARCHAR(14), emp.CNPJ) AS cnpj_rev, ");
            message.AppendLine(" CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_rev, ");
            // The phone number goes through the database function FUN_SomenteNumeros before being
            // cut to 15 characters.
            message.AppendLine(" CONVERT(VARCHAR(15), dbo.FUN_SomenteNumeros(emp.Telefone)) AS fone_rev, ");
            message.AppendLine(" CONVERT(VARCHAR(70), emp.Email) AS mail_rev, ");
            message.AppendLine(" CONVERT(VARCHAR(60), emp.Endereco) AS ende_rev, ");
            // The comp_rev column is always NULL, but it is kept so that the result has a fixed
            // set of columns.
            message.AppendLine(" CONVERT(VARCHAR(60), NULL) AS comp_rev, ");
            message.AppendLine(" CONVERT(VARCHAR(60), emp.EnderecoNr) AS nume_rev, ");
            message.AppendLine(" CONVERT(VARCHAR(60), emp.Bairro) AS bair_rev ");
            message.AppendLine(" FROM TAB_Empresas AS emp ");
            // This is an INNER JOIN, so a company with no matching city row returns nothing at
            // all.
            message.AppendLine(" INNER JOIN TAB_Cidades AS cid ON emp.CodCidades = cid.Cod ");
            message.AppendLine(" WHERE emp.Cod = " + CodigoSeguro(codi_rev) + "; ");

            return message.ToString();
        }

        #endregion

        #region Invoice

        /// <summary>
        /// Returns one row per invoice item and lot for the company, between the two dates
        /// inclusive. The parameters are optional only in the C# signature. A null codi_rev turns
        /// into NULL in the WHERE clause, which matches no note.
        /// </summary>
        public static String Invoice(String codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            StringBuilder message = new StringBuilder();

            // The helper's text must end with a complete CTE definition, because " SELECT " is
            // appended straight after it.
            message.Append(" WITH " + ImplantaHelper.RetornaCTEProdutosFornecedores(TipoFornecedorAgrotoxico.SumitomoChemicalAgricola));
            message.Append(" SELECT ");
            message.AppendLine(" CONVERT(VARCHAR(max), CONVERT(VARCHAR, nt.Cod)) AS codi_ven, ");
            message.AppendLine(" CONVERT(VARCHAR(20), nt.CodEmpresas) AS codi_rev, ");
            message.AppendLine(" CONVERT(VARCHAR(20), prof.CodClientes) AS codi_fab, ");
            message.AppendLine(" CONVERT(VARCHAR(20), nt.NumeroNota) AS nume_ven, ");
            message.AppendLine(" CONVERT(VARCHAR(20), nt.Serie) AS seri_ven, ");
            message.AppendLine(" CONVERT(VARCHAR(1), nat.FinalidadeNFe) AS fina_ven, ");
            // Style 23 renders the date as yyyy-mm-dd. The date comes from the OUTER APPLY below,
            // so it is the original emission date when one is set.
            message.AppendLine(" CONVERT(VARCHAR(10), oa_data_ven.data_ven, 23) AS data_ven, ");
            message.AppendLine(" CONVERT(VARCHAR(2), nt.modelo) AS modl_ven, ");
            // Returns '1' when the note has no protocol, either NULL or empty, and '0' when it has
            // one.
            message.AppendLine(" CASE ISNULL(nt.NFeProtocoloEnvio, '') ");
            message.AppendLine("     WHEN '' THEN '1' ");
            message.AppendLine("     ELSE '0' ");
            message.AppendLine(" END AS emit_ven, ");
            message.AppendLine(" CONVERT(VARCHAR(max), NULL) AS obsv_ven, ");
            // When FinalidadeNFe is 1 there is no origin note. For any other value, including
            // NULL, the query looks up the note in CodNotaOrigem and joins its number and series.
            // For example, number 123 and series 1 give '123.1'.
            message.AppendLine(" CASE ISNULL(nat.FinalidadeNFe, 0) ");
            message.AppendLine("     WHEN 1 THEN NULL ");
            message.AppendLine("     ELSE ( ");
            message.AppendLine("         SELECT  ");
            message.AppendLine("             CONVERT(VARCHAR(max), ISNULL(NumeroNota, '')) + '.' + ISNULL(Serie, '') ");
            message.AppendLine("         FROM TAB_Notas ");
            message.AppendLine("         WHERE Cod = nt.CodNotaOrigem ");
            message.AppendLine("     ) ");
            message.AppendLine(" END AS orig_ven, ");
            // The CPF is used when it is filled in. Otherwise the client's CNPJ is used.
            message.AppendLine("    CONVERT(VARCHAR(14), CASE ISNULL(cli.CPF, '') WHEN ''");
            message.AppendLine("        THEN CONVERT(VARCHAR(14), cli.CNPJ)");
            message.AppendLine("        ELSE CONVERT(VARCHAR(14), cli.CPF)");
            message.AppendLine("    END) AS dest_ven,");
            // Dots are stripped from the code. For example, '5.102' becomes '5102'. The same value
            // also feeds cfop_ven at a width of 4.
            message.AppendLine(" CONVERT(VARCHAR(20), REPLACE(it.cfop, '.', '')) AS oper_ven, ");
            // A description set up in TAB_ConfiguracaoIntegracaoCFOPViews takes priority.
            // Otherwise the nature's Agrupamento is used, unless it is empty, and then its
            // Descricao.
            message.AppendLine(" CASE");
            message.AppendLine("     WHEN ISNULL(cfCfop.DescricaoOperacao, '') != ''");
            message.AppendLine("     THEN cfCfop.DescricaoOperacao");
            message.AppendLine("     ELSE CONVERT(VARCHAR(60), ISNULL(NULLIF(nat.Agrupamento, ''), nat.Descricao))");
            message.AppendLine(" END AS desc_opr,");
            // Tipo 0 maps to 'E'. Every other value, including NULL through the ELSE branch, maps
            // to 'S'.
            message.AppendLine(" CASE nat.Tipo ");
            message.AppendLine("     WHEN 0 THEN 'E' ");
            message.AppendLine("     ELSE 'S' ");
            message.AppendLine(" END AS sina_opr, ");
            message.AppendLine(" CONVERT(VARCHAR(4), REPLACE(it.cfop, '.', '')) AS cfop_ven, ");
            // Only Situacao 'N' counts as 'A'. Any other status, NULL included, becomes 'C'.
            message.AppendLine(" CASE nt.Situacao ");
            message.AppendLine("     WHEN 'N' THEN 'A' ");
            message.AppendLine("     ELSE 'C' ");
            message.AppendLine(" END AS stat_ven, ");
            // A note with no NFeID still gets a key column, set to the fixed text 'registroSemId'.
            message.AppendLine(" CONVERT(VARCHAR(44), CASE WHEN ISNULL(nt.NFeID, '') <> '' THEN nt.NFeID ELSE 'registroSemId' END) AS chav_ven, ");
            message.AppendLine(" CONVERT(VARCHAR(20), it.CodProdutos) AS codi_pro, ");
            message.AppendLine(" CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro, ");
            message.AppendLine(" CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro, ");
            message.AppendLine(" CONVERT(VARCHAR(20), NULL) AS cind_pro, ");
            message.AppendLine(" CONVERT(DECIMAL(18,4), it.ValorTotal) AS pbru_ivn, ");
            message.AppendLine(" CONVERT(DECIMAL(18,4), it.ValorLiquido) AS pliq_ivn, ");
            message.AppendLine(" CONVERT(numeric(18,3), it.QuantidadeLiquida) AS qtde_ivn, ");
            // A seller code of 0 becomes NULL, so the seller fields are empty when there is no
            // seller.
            message.AppendLine(" CONVERT(VARCHAR(20), NULLIF(nt.CodVendedor, 0)) AS codi_ved, ");
            message.AppendLine(" CONVERT(VARCHAR(60), NULLIF(fun.Descricao, '')) AS nome_ved, ");
            message.AppendLine(" CONVERT(VARCHAR(14), NULLIF(fun.CPF, '')) AS cpfc_ved, ");
            // The city of the note's delivery address wins when it resolves. Otherwise the
            // client's own city is used.
            message.AppendLine(" CONVERT(CHAR(7), (CASE WHEN cidEnd.CodCidadeIBGE IS NOT NULL THEN cidEnd.CodCidadeIBGE");
            message.AppendLine("                        ELSE cid.CodCidadeIBGE END)) AS muni_cli ");
            message.AppendLine(" FROM TAB_Notas nt ");
            // The derived table splits each item by lot. Because of the LEFT JOIN, an item with no
            // lot rows yields one row at its full quantity. An item with lots yields one row per
            // lot, and each value is prorated by the lot's share of the item quantity.
            message.AppendLine(" INNER JOIN ( ");
            message.AppendLine("     SELECT  ");
            message.AppendLine("         it.CodNotas, ");
            message.AppendLine("         it.CodProdutos, ");
            message.AppendLine("         ISNULL(it.CodPedidos, 0) AS CodPedidos, ");
            message.AppendLine("         it.CFOP, ");
            message.AppendLine("         it.ValorICM AS ValorICM_Item, ");
            // The ICMS value is prorated by lot. For example, an item of quantity 10 with ICMS 100
            // and lots of 4 and 6 gives 40 and 60.
            message.AppendLine("         SUM( ");
            message.AppendLine("             CASE  ");
            message.AppendLine("                 WHEN itl.Quantidade IS NULL THEN it.ValorICM ");
            message.AppendLine("                 ELSE it.ValorICM * (itl.Quantidade / it.QuantidadeLiquida) ");
            message.AppendLine("             END ");
            message.AppendLine("         ) AS ValorICM, ");
            message.AppendLine("         ISNULL(itl.Lote, '') AS Lote, ");
            // The quantity falls back to 1 when the item has no lot and QuantidadeLiquida is NULL.
            message.AppendLine("         SUM( ");
            message.AppendLine("             CASE  ");
            message.AppendLine("                 WHEN itl.Quantidade IS NULL THEN ISNULL(it.QuantidadeLiquida, 1) ");
            message.AppendLine("                 ELSE ISNULL(itl.Quantidade, 0) ");
            message.AppendLine("             END ");
            message.AppendLine("         ) AS QuantidadeLiquida, ");
            // The gross value is the unit price times the row's quantity. For example, a unit
            // price of 5 with lots of 4 and 6 gives 20 and 30.
            message.AppendLine("         SUM( ");
            message.AppendLine("             ISNULL(it.ValorUnitario, 0) * ");
            message.AppendLine("             CASE  ");
            message.AppendLine("                 WHEN itl.Quantidade IS NULL THEN ISNULL(it.QuantidadeLiquida, 1) ");
            message.AppendLine("                 ELSE ISNULL(itl.Quantidade, 1) ");
            message.AppendLine("             END ");
            message.AppendLine("         ) AS ValorTotal, ");
            // The net value is the gross value plus the item's expenses, freight, ST, IPI, FCP-ST
            // and surcharge, minus its discount. A lot row takes these charges in its share of the
            // item quantity.
            message.AppendLine("         SUM( ");
            message.AppendLine("             ( ");
            message.AppendLine("             ISNULL(it.ValorDespesas, 0) + ");
            message.AppendLine("             ISNULL(it.ValorFrete, 0) + ");
            message.AppendLine("             ISNULL(it.ValorSubstituicaoTributaria, 0) + ");
            message.AppendLine("             ISNULL(it.ValorIPI, 0) + ");
            message.AppendLine("             ISNULL(it.ValorFCPST, 0) + ");
            message.AppendLine("             ISNULL(it.ValorAcrescimo, 0) - ");
            message.AppendLine("             ISNULL(it.ValorDesconto, 0) ");
            message.AppendLine("             ) * CASE WHEN itl.Quantidade IS NULL THEN 1 ELSE itl.Quantidade / it.QuantidadeLiquida END + ");
            message.AppendLine("             ( ");
            message.AppendLine("                 ISNULL(it.ValorUnitario, 0) * ");
            message.AppendLine("                 CASE  ");
            message.AppendLine("                     WHEN itl.Quantidade IS NULL THEN ISNULL(it.QuantidadeLiquida, 1) ");
            message.AppendLine("                     ELSE ISNULL(itl.Quantidade, 1) ");
            message.AppendLine("                 END ");
            message.AppendLine("             ) ");
            message.AppendLine("         ) AS ValorLiquido ");
            message.AppendLine("     FROM TAB_NotasItens it ");
            message.AppendLine("     LEFT JOIN TAB_NotasItensLote itl ON itl.CodNotasItens = it.Cod ");
            message.AppendLine("     INNER JOIN TAB_Produtos prod ON prod.Cod = it.CodProdutos ");
            // Grouping by it.Cod and the lot keeps separate items of the same product apart. Each
            // resulting row is one item-lot pair.
            message.AppendLine("     GROUP BY  ");
            message.AppendLine("         it.Cod,  ");
            message.AppendLine("         it.CodProdutos,  ");
            message.AppendLine("         it.CodNotas,  ");
            message.AppendLine("         it.CFOP,  ");
            message.AppendLine("         ISNULL(it.CodPedidos, 0),  ");
            message.AppendLine("         ISNULL(itl.Lote, ''),  ");
            message.AppendLine("         it.ValorICM ");
            message.AppendLine(" ) it ON it.CodNotas = nt.Cod ");
            // This join limits the lines to products returned by the supplier CTE, which drops
            // notes with no such items.
            message.AppendLine(" INNER JOIN CTE_ProdutosFornecedores proF ON it.CodProdutos = proF.CodProdutos ");
            message.AppendLine(" INNER JOIN TAB_NaturezaOperacao nat ON nt.CodNaturezaOperacao = nat.Cod ");
            message.AppendLine(" INNER JOIN TAB_Clientes cli ON nt.CodClientes = cli.Cod ");
            message.AppendLine(" INNER JOIN TAB_Produtos prod ON it.CodProdutos = prod.Cod ");
            message.AppendLine(" INNER JOIN TAB_ProdutosGrupos grp ON prod.CodProdutosGrupos = grp.Cod ");
            message.AppendLine(" INNER JOIN TAB_Empresas emp ON nt.CodEmpresas = emp.Cod ");
            message.AppendLine(" INNER JOIN TAB_Cidades cid ON cli.CodCidades = cid.Cod ");
            message.AppendLine(" LEFT JOIN TAB_ClientesEnderecos cliEnd ON nt.CodClientesEnderecos = cliEnd.Cod ");
            message.AppendLine(" LEFT JOIN TAB_Cidades cidEnd ON cliEnd.CodCidades = cidEnd.Cod ");
            message.AppendLine(" LEFT JOIN TAB_ClientesInscricoes cliIns ON nt.CodClientesInscricoes = cliIns.Cod ");
            message.AppendLine(" LEFT JOIN TAB_Funcionarios fun ON nt.CodVendedor = fun.Cod ");
            message.AppendLine(" LEFT JOIN TAB_ConfiguracaoIntegracaoCFOPViews cfCfop ON it.CFOP = cfCfop.CFOP");
            // The APPLY joins the note to itself by Cod, so it yields exactly one row. It gives
            // data_ven, which is used both in the output and in the date filter. DataEmissao
            // stands in when DataEmissaoOriginal is missing.
            message.AppendLine(" OUTER APPLY (");
            message.AppendLine("    SELECT");
            message.AppendLine("        CASE");
            message.AppendLine("            WHEN ISNULL(nt.DataEmissaoOriginal, '') = '' THEN nt.DataEmissao");
            message.AppendLine("            ELSE nt.DataEmissaoOriginal");
            message.AppendLine("        END AS data_ven");
            message.AppendLine("    FROM TAB_Notas AS nt2");
            message.AppendLine("    WHERE nt.Cod = nt2.Cod");
            message.AppendLine(" ) AS oa_data_ven");
            // Products whose group Classificacao is 3 are excluded. A NULL classification counts
            // as 0 and is kept. Only natures flagged IntegrarSumitomoChemical = 1 are exported.
            message.AppendLine(" WHERE ISNULL(grp.Classificacao, 0) <> 3 ");
            message.AppendLine("   AND nat.IntegrarSumitomoChemical = 1 ");
            message.AppendLine("  AND nt.CodEmpresas = " + CodigoSeguro(codi_rev));
            // Both date bounds are inclusive and compare against the effective emission date, not
            // against DataEmissao directly.
            message.AppendLine("  AND oa_data_ven.data_ven >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            message.AppendLine("  AND oa_data_ven.data_ven <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");

            return message.ToString();
        }

        #endregion

        #region Stock

        /// <summary>
        /// Returns one row per day, product and lot, with the stock balance as of that day and the
        /// available quantity. The company code is also given to the helper, so the CTEs it builds
        /// can use it.
        /// </summary>
        public static String Stock(String codi_rev, DateTime? dataInicial, DateTime? dataFinal)
        {
            StringBuilder message = new StringBuilder();

            // CTE_Datas supplies the days in the range through DataAtual. The cross join below
            // pairs each day with each supplier product of the company.
            message.Append(" WITH " + ImplantaHelper.RetornaCTEStock(codi_rev, TipoFornecedorAgrotoxico.SumitomoChemicalAgricola));
            message.Append(" SELECT ");
            message.AppendLine("     codi_rev, ");
            message.AppendLine("     codi_fab, ");
            message.AppendLine("     codi_pro, ");
            message.AppendLine("     desc_pro, ");
            message.AppendLine("     unid_pro, ");
            message.AppendLine("     cind_pro, ");
            message.AppendLine("     date_pro, ");
            message.AppendLine("     lote_pro, ");
            message.AppendLine("     dven_pro, ");
            // tipo_est is not in the outer GROUP BY, so the balances of the different stock types
            // are added together here.
            message.AppendLine("     SUM(qtde_pro) AS qtde_pro, ");
            message.AppendLine("     qtdi_pro ");
            message.AppendLine(" FROM ( ");
            // Joining TAB_Kardex yields one row per movement. DISTINCT collapses the repeats of a
            // stock type, and the outer SUM adds the balances of the stock types for the same day
            // and lot.
            message.AppendLine("         SELECT DISTINCT ");
            // Keeping tipo_est in the DISTINCT stops two stock types that have the same balance on
            // a day from collapsing into one row before they are summed.
            message.AppendLine("             kar.TipoEstoque AS tipo_est, ");
            message.AppendLine("             CONVERT(VARCHAR(20), est.CodEmpresas) AS codi_rev, ");
            message.AppendLine("             CONVERT(VARCHAR(20), prod.CodClientes) AS codi_fab, ");
            message.AppendLine("             CONVERT(VARCHAR(20), prod.CodProdutos) AS codi_pro, ");
            message.AppendLine("             CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro, ");
            message.AppendLine("             CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro, ");
            message.AppendLine("             CONVERT(VARCHAR(15), NULL) AS cind_pro, ");
            message.AppendLine("             CONVERT(VARCHAR(10), CTE_Datas.DataAtual, 23) AS date_pro, ");
            message.AppendLine("             CONVERT(VARCHAR(20), NULLIF(kar.Lote,'')) AS lote_pro, ");
            message.AppendLine("             CONVERT(VARCHAR(10), lote.Validade, 23) AS dven_pro, ");
            // A day with no movement on or before it has no APPLY row, so its balance is 0.
            message.AppendLine("             CONVERT(NUMERIC(18,3), ISNULL((oa.EstoqueAtual), 0)) AS qtde_pro, ");
            // qtdi_pro is part of the outer GROUP BY, so it is carried through rather than summed.
            message.AppendLine("             CONVERT(NUMERIC(18, 3), ISNULL(disp.Disponivel, 0)) AS qtdi_pro ");
            message.AppendLine("         FROM CTE_Datas  ");
            message.AppendLine("         CROSS JOIN CTE_ProdutosFornecedores prod ");
            message.AppendLine("         INNER JOIN CTE_Disponivel disp ON disp.CodProdutos = prod.CodProdutos AND disp.CodEmpresas = prod.CodEmpresas ");
            message.AppendLine("         INNER JOIN TAB_ProdutosEstoque est ON est.CodProdutos = prod.CodProdutos AND est.CodEmpresas = prod.CodEmpresas ");
            message.AppendLine("         INNER JOIN TAB_ProdutosGrupos grp ON prod.CodProdutosGrupos = grp.Cod ");
            message.AppendLine("         INNER JOIN TAB_Kardex AS kar ON kar.CodProdutos = prod.CodProdutos AND kar.CodEmpresas = prod.CodEmpresas ");
            // When lote.CodEmpresas is NULL or 0, the CASE compares kar.CodEmpresas with itself.
            // Lot details recorded without a company then match any company, while the others must
            // match the movement's company.
            message.AppendLine("         LEFT JOIN TAB_ProdutosLotesDetalhes AS lote ON prod.CodProdutos = lote.CodProdutos ");
            message.AppendLine("             AND kar.Lote = lote.Lote ");
            message.AppendLine("             AND kar.CodEmpresas = CASE ISNULL(lote.CodEmpresas,0) ");
            message.AppendLine("                                   WHEN 0 THEN kar.CodEmpresas ");
            message.AppendLine("                                   ELSE lote.CodEmpresas END ");
            message.AppendLine("          OUTER APPLY ( ");
            // Finds the latest Kardex movement on or before the day for the same product, lot,
            // company and stock type. A NULL lot matches a NULL lot explicitly. The highest Cod
            // wins first. For example, with a balance of 10 after day 1 and 7 after day 5, day 3
            // reads 10 and day 6 reads 7.
            message.AppendLine("              SELECT TOP 1 ");
            message.AppendLine("                  k1.EstoqueAtual, ");
            message.AppendLine("                  k1.Custo ");
            message.AppendLine("              FROM TAB_Kardex k1 ");
            message.AppendLine("              WHERE k1.CodProdutos = kar.CodProdutos ");
            message.AppendLine("                  AND (k1.Lote = kar.Lote OR (k1.Lote IS NULL AND kar.Lote IS NULL)) ");
            message.AppendLine("                  AND k1.CodEmpresas = kar.CodEmpresas ");
            message.AppendLine("                  AND k1.TipoEstoque = kar.TipoEstoque ");
            message.AppendLine("                  AND k1.Data <= CTE_Datas.DataAtual ");
            message.AppendLine("              ORDER BY k1.Cod DESC, k1.Data DESC ");
            message.AppendLine("          ) AS oa ");
            // Only TAB_ProdutosEstoque rows of TipoEstoque 1 are joined, while the Kardex balances
            // cover every stock type.
            message.AppendLine("          WHERE est.TipoEstoque = 1  ");
            message.AppendLine("              AND ISNULL(grp.Classificacao, 0) <> 3 ");
            message.AppendLine("             AND prod.CodEmpresas = " + CodigoSeguro(codi_rev));
            // Both day bounds are inclusive.
            message.AppendLine("             AND CTE_Datas.DataAtual >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            message.AppendLine("             AND CTE_Datas.DataAtual <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            message.AppendLine(" ) AS query ");
            message.AppendLine(" GROUP BY codi_rev, codi_fab, codi_pro, desc_pro, unid_pro, cind_pro, date_pro, lote_pro, dven_pro, qtdi_pro ");
            // MAXRECURSION 0 removes SQL Server's default limit of 100 recursion levels. A
            // recursive CTE in the WITH clause therefore does not fail once it passes 100 levels,
            // for example on a long date range.
            message.AppendLine("OPTION (MAXRECURSION 0);");

            return message.ToString();
        }

        #endregion

        /// <summary>
        /// Parses the text as a long and returns its canonical digits, so '  42' gives '42'.
        /// Anything that does not parse, including null, empty, decimals and values outside the
        /// range of long, gives the literal NULL, and a comparison with it matches no rows.
        /// </summary>
        private static String CodigoSeguro(String codigo)
        {
            long valor;
            return long.TryParse(codigo, out valor) ? valor.ToString() : "NULL";
        }
    }
}
