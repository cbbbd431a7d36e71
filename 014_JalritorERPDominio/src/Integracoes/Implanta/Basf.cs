/*
 * Builds SQL Server query text for a supplier integration, one static method per exported dataset:
 * distributor, invoice items, monthly billing totals, daily stock and customers. Each method
 * assembles the statement in a StringBuilder and returns it as a string; nothing is run here, and
 * the caller executes it. Every method filters on the company code, which goes through
 * CodigoSeguro before being spliced in. Invoice, Stock and FinancialAndReceiving open with a WITH
 * clause from ImplantaHelper and join its CTE_ProdutosFornecedores to keep only that supplier's
 * products. Stock also needs the CTE_Datas calendar.
 */
using System;
using System.Globalization;
using System.Text;
using FormatHelper = Evvavex.Util.FormatHelper;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using VO = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Integracoes.Implanta
{
    /// <summary>
    /// Holds no state, so every method can be called in any order and from any thread.
    /// </summary>
    public static class Basf
    {
        /// <summary>
        /// Retorna o código numérico para uso na consulta, ou NULL quando inválido
        /// </summary>
        private static string CodigoSeguro(string codigo)
        {
            // Makes sure only a number reaches the SQL text: the code is parsed to a long and
            // written back out.
            long valor;
            // NumberStyles.Integer allows surrounding spaces and a leading sign, so "0042" gives
            // "42", " 7 " gives "7" and "-3" gives "-3". Null, "12a" and values beyond the long
            // range all fail the parse.
            if (long.TryParse(codigo, NumberStyles.Integer, CultureInfo.InvariantCulture, out valor))
                return valor.ToString(CultureInfo.InvariantCulture);
            // When parsing fails, the literal NULL is spliced in. A comparison such as "Cod =
            // NULL" is never true under the default ANSI_NULLS setting, so the query returns no
            // rows instead of an error.
            return "NULL";
        }

        #region Distributor
        /// <summary>
        /// Distribuidor
        /// </summary>
        public static string Distributor(string codi_rev)
        {
            // Returns at most one row: the company with that code, with its city's IBGE code.
            StringBuilder sql = new StringBuilder();
            sql.Append(" SELECT ");
            sql.AppendLine(" CONVERT(VARCHAR(20), emp.Cod) AS codi_rev, ");
            sql.AppendLine(" CONVERT(VARCHAR(60), emp.RazaoSocial) AS raza_rev, ");
            sql.AppendLine(" CONVERT(VARCHAR(60), ISNULL(emp.Descricao, '')) AS fant_rev, ");
            sql.AppendLine(" CONVERT(VARCHAR(14), emp.CNPJ) AS cnpj_rev, ");
            // CHAR(7) pads a shorter IBGE code with trailing spaces.
            sql.AppendLine(" CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_rev ");
            sql.AppendLine(" FROM TAB_Empresas AS emp ");
            // Inner join, so a company whose CodCidades matches no city yields an empty result.
            sql.AppendLine(" INNER JOIN TAB_Cidades AS cid ON emp.CodCidades = cid.Cod ");
            // The trailing semicolon ends the statement, so nothing can be appended after it.
            sql.AppendLine(" WHERE emp.Cod = " + CodigoSeguro(codi_rev) + "; ");

            return sql.ToString();
        }
        #endregion

        #region Invoice
        /// <summary>
        /// Nota Fiscal Venda
        /// </summary>
        public static string Invoice(string codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            StringBuilder sql = new StringBuilder();
            // The helper's text must define CTE_ProdutosFornecedores with CodProdutos and
            // CodClientes columns, and it must end where a SELECT can follow. Both columns are
            // used below, and CodClientes becomes codi_fab.
            sql.Append(" WITH " + ImplantaHelper.RetornaCTEProdutosFornecedores(TipoFornecedorAgrotoxico.Basf));
            sql.AppendLine("SELECT");
            // One output row per note item of a supplier product, so a note with three such items
            // repeats the note columns three times.
            sql.AppendLine("    CONVERT(VARCHAR(MAX), nt.Cod) AS codi_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(20), nt.CodEmpresas) AS codi_rev,");
            sql.AppendLine("    CONVERT(VARCHAR(20), CTE_ProdutosFornecedores.CodClientes) AS codi_fab,");
            sql.AppendLine("    CONVERT(VARCHAR(20), nt.NumeroNota) AS nume_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(20), nt.Serie) AS seri_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(1), nat.FinalidadeNFe) AS fina_ven,");
            // Reads the date chosen in the OUTER APPLY at the end, so filter, order and output all
            // use the same date.
            sql.AppendLine("    CONVERT(DATE, oa_data_ven.data_ven, 126) AS data_ven,");
            // Takes one payment row's date as the due date. A note with no payment row gets NULL
            // here and in the payment columns below.
            sql.AppendLine("    CONVERT(DATE, (");
            sql.AppendLine("        SELECT TOP 1 data");
            sql.AppendLine("        FROM TAB_NotasFormasPagamento pag");
            sql.AppendLine("        WHERE pag.codNotas = nt.cod");
            sql.AppendLine("    ), 126) AS datv_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(MAX), CONVERT(VARCHAR, nt.NotaOrigem)) AS orig_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(20), (");
            sql.AppendLine("        SELECT TOP 1 tipo");
            sql.AppendLine("        FROM TAB_NotasFormasPagamento pag");
            sql.AppendLine("        WHERE pag.codNotas = nt.cod");
            sql.AppendLine("    )) AS codi_con,");
            // Maps the payment type code to a text. For example 4 gives 'Boleto', and any code
            // outside 1 to 7 gives NULL.
            sql.AppendLine("    CONVERT(VARCHAR(60), CASE (");
            sql.AppendLine("        SELECT TOP 1 tipo");
            sql.AppendLine("        FROM TAB_NotasFormasPagamento pag");
            sql.AppendLine("        WHERE pag.codNotas = nt.cod");
            sql.AppendLine("    )");
            sql.AppendLine("        WHEN 1 THEN 'Dinheiro'");
            sql.AppendLine("        WHEN 2 THEN 'Cheque'");
            sql.AppendLine("        WHEN 3 THEN 'Cartao'");
            sql.AppendLine("        WHEN 4 THEN 'Boleto'");
            sql.AppendLine("        WHEN 5 THEN 'A Prazo'");
            sql.AppendLine("        WHEN 6 THEN 'Credito/Adiantamento'");
            sql.AppendLine("        WHEN 7 THEN 'Devolucao'");
            sql.AppendLine("        ELSE NULL");
            sql.AppendLine("    END) AS desc_con,");
            // Filled only when the payment type is above 0: note tipo 0 gives 'P', any other tipo
            // gives 'R'. No payment row makes the test unknown, which falls to NULL.
            sql.AppendLine("    CONVERT(VARCHAR(1), CASE WHEN (");
            sql.AppendLine("        SELECT TOP 1 tipo");
            sql.AppendLine("        FROM TAB_NotasFormasPagamento pag");
            sql.AppendLine("        WHERE pag.codNotas = nt.cod");
            sql.AppendLine("    ) > 0 THEN CASE nt.tipo");
            sql.AppendLine("        WHEN 0 THEN 'P'");
            sql.AppendLine("        ELSE 'R'");
            sql.AppendLine("    END ELSE NULL END) AS tipo_con,");
            // Same condition as tipo_con. The average term comes from v_notasPrazoMedio, and 1 is
            // used when the view has no row for the note.
            sql.AppendLine("    CONVERT(VARCHAR(60), CASE WHEN (");
            sql.AppendLine("        SELECT TOP 1 tipo");
            sql.AppendLine("        FROM TAB_NotasFormasPagamento pag");
            sql.AppendLine("        WHERE pag.codNotas = nt.cod");
            sql.AppendLine("    ) > 0 THEN ISNULL((");
            sql.AppendLine("        SELECT TOP 1 v.prazoMedio");
            sql.AppendLine("        FROM v_notasPrazoMedio v");
            sql.AppendLine("        WHERE v.Cod = nt.cod");
            sql.AppendLine("    ), 1) ELSE NULL END) AS praz_con,");
            // Dots are stripped from the CFOP, so "5.102" becomes "5102". cfop_ven below repeats
            // the value but is cut to four characters.
            sql.AppendLine("    CONVERT(VARCHAR(20), REPLACE(it.cfop, '.', '')) AS oper_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(60), nat.Descricao) AS desc_opr,");
            sql.AppendLine("    CONVERT(VARCHAR(1), CASE nat.Tipo");
            sql.AppendLine("        WHEN 0 THEN 'E'");
            sql.AppendLine("        ELSE 'S'");
            sql.AppendLine("    END) AS sina_opr,");
            sql.AppendLine("    CONVERT(VARCHAR(4), REPLACE(it.cfop, '.', '')) AS cfop_ven,");
            // Only status 'N' maps to 'A'; every other status, NULL included, maps to 'C'.
            sql.AppendLine("    CONVERT(VARCHAR(1), CASE nt.Situacao");
            sql.AppendLine("        WHEN 'N' THEN 'A'");
            sql.AppendLine("        ELSE 'C'");
            sql.AppendLine("    END) AS stat_ven,");
            // The CPF wins when it is non-empty; otherwise the CNPJ is used. cnpj_cli repeats the
            // same rule.
            sql.AppendLine("    CONVERT(VARCHAR(14), CASE ISNULL(cli.CPF, '')");
            sql.AppendLine("        WHEN '' THEN cli.CNPJ");
            sql.AppendLine("        ELSE cli.CPF");
            sql.AppendLine("    END) AS dest_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(20), nt.CodClientes) AS codi_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(14), CASE ISNULL(cli.CPF, '')");
            sql.AppendLine("        WHEN '' THEN cli.CNPJ");
            sql.AppendLine("        ELSE cli.CPF");
            sql.AppendLine("    END) AS cnpj_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(65), cli.Descricao) AS nome_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(60), NULLIF(cli.Endereco, '')) AS enco_cli,");
            // Only values that ISNUMERIC accepts are kept, so "120" stays and "S/N" becomes NULL.
            sql.AppendLine("    CONVERT(VARCHAR(10), CASE WHEN ISNUMERIC(cli.EnderecoNumero) = 1 THEN cli.EnderecoNumero ELSE NULL END) AS nume_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(40), NULLIF(cli.Bairro, '')) AS bair_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(60), NULLIF(cli.EnderecoComplemento, '')) AS comp_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(9), NULLIF(dbo.FUN_SomenteNumeros(cli.CEP), '')) AS cepc_cli,");
            sql.AppendLine("    CONVERT(CHAR(7), NULLIF(cid.CodCidadeIBGE, '')) AS muni_cli,");
            // Falls back to 0 when the note has no registration, which the LEFT JOIN turns into
            // NULL.
            sql.AppendLine("    CONVERT(VARCHAR(20), ISNULL(NULLIF(cliIns.Cod, ''), 0)) AS codi_prp,");
            // Prefers the registration's description, then its district plus street. If either of
            // those is NULL the concatenation is NULL, and the customer's own name is used.
            sql.AppendLine("    CONVERT(VARCHAR(60), ISNULL(NULLIF(CASE ISNULL(cliIns.Descricao, '')");
            sql.AppendLine("        WHEN '' THEN cliIns.Bairro + ' ' + cliIns.Endereco");
            sql.AppendLine("        ELSE cliIns.Descricao");
            sql.AppendLine("    END, ''), cli.Descricao)) AS nome_prp,");
            sql.AppendLine("    CONVERT(REAL, NULL) AS area_prp,");
            // Each property address column takes the registration's value when it is non-empty and
            // falls back to the customer's value.
            sql.AppendLine("    ISNULL(NULLIF(CONVERT(VARCHAR(60), cliIns.Endereco), ''), cli.Endereco) AS enco_prp,");
            sql.AppendLine("    ISNULL(NULLIF(CONVERT(VARCHAR(40), cliIns.Bairro), ''), cli.Bairro) AS bair_prp,");
            sql.AppendLine("    ISNULL(NULLIF(CONVERT(VARCHAR(60), cliIns.EnderecoComplemento), ''), cli.EnderecoComplemento) AS comp_prp,");
            sql.AppendLine("    ISNULL(NULLIF(CONVERT(VARCHAR(9), dbo.FUN_SomenteNumeros(cliIns.CEP)), ''), cli.CEP) AS cepp_prp,");
            sql.AppendLine("    ISNULL(NULLIF(CONVERT(CHAR(7), cidIns.CodCidadeIBGE), ''), cid.CodCidadeIBGE) AS muni_prp,");
            sql.AppendLine("    CONVERT(DATETIME, NULL) AS duma_prp,");
            sql.AppendLine("    CONVERT(VARCHAR(20), it.CodProdutos) AS codi_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(14), (");
            sql.AppendLine("        SELECT TOP 1 br.CodigoBarra");
            sql.AppendLine("        FROM TAB_ProdutosCodigoBarra br");
            sql.AppendLine("        WHERE br.CodProdutos = it.CodProdutos");
            sql.AppendLine("    )) AS barr_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(20), NULL) AS lote_ivn,");
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), ISNULL(it.ValorICM, 0)) AS icms_ivn,");
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), ISNULL(it.ValorIPI, 0)) AS iipi_ivn,");
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), ISNULL(it.ValorPIS, 0)) AS ipis_ivn,");
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), ISNULL(it.ValorCOFINS, 0)) AS icof_ivn,");
            sql.AppendLine("    CONVERT(VARCHAR(20), NULLIF(it.CodCulturas, 0)) AS codi_cul,");
            sql.AppendLine("    CONVERT(VARCHAR(60), cul.Descricao) AS desc_cul,");
            // Gross value = unit price × quantity, where a missing quantity counts as 1. For
            // example 10 × 5 = 50.
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), (ISNULL(it.ValorUnitario, 0) * ISNULL(it.QuantidadeLiquida, 1))) AS pbru_ivn,");
            // Net value adds expenses, freight, ST, IPI and surcharge to the gross value and
            // subtracts the discount. With gross 50, freight 3, IPI 2 and discount 5: 50 + 3 + 2 −
            // 5 = 50.
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), (");
            sql.AppendLine("        ISNULL(it.ValorDespesas, 0) +");
            sql.AppendLine("        ISNULL(it.ValorFrete, 0) +");
            sql.AppendLine("        ISNULL(it.ValorSubstituicaoTributaria, 0) +");
            sql.AppendLine("        ISNULL(it.ValorIPI, 0) +");
            sql.AppendLine("        ISNULL(it.ValorAcrescimo, 0) -");
            sql.AppendLine("        ISNULL(it.ValorDesconto, 0) +");
            sql.AppendLine("        (ISNULL(it.ValorUnitario, 0) * ISNULL(it.QuantidadeLiquida, 1))");
            sql.AppendLine("    )) AS pliq_ivn,");
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), 0) AS pbar_ivn,");
            // No ISNULL here, so a missing quantity stays NULL in this column even though the
            // price columns count it as 1.
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), it.QuantidadeLiquida) AS qtde_ivn,");
            sql.AppendLine("    CONVERT(VARCHAR(20), NULLIF(nt.CodVendedor, 0)) AS codi_ved,");
            sql.AppendLine("    NULLIF(CONVERT(VARCHAR(60), fun.Descricao), '') AS nome_ved,");
            sql.AppendLine("    NULLIF(CONVERT(VARCHAR(14), dbo.FUN_SomenteNumeros(fun.CPF)), '') AS cpfc_ved");
            sql.AppendLine("FROM TAB_Notas nt");
            // These inner joins drop any item whose note has no matching nature, customer, product
            // or customer city.
            sql.AppendLine("INNER JOIN TAB_NotasItens it ON it.CodNotas = nt.Cod");
            sql.AppendLine("INNER JOIN CTE_ProdutosFornecedores ON it.CodProdutos = CTE_ProdutosFornecedores.CodProdutos");
            sql.AppendLine("INNER JOIN TAB_NaturezaOperacao nat ON nt.CodNaturezaOperacao = nat.Cod");
            sql.AppendLine("INNER JOIN TAB_Clientes cli ON nt.CodClientes = cli.Cod");
            sql.AppendLine("INNER JOIN TAB_Produtos prod ON it.CodProdutos = prod.Cod");
            sql.AppendLine("INNER JOIN TAB_Cidades cid ON cid.Cod = cli.CodCidades");
            // These LEFT JOINs keep the item when there is no salesperson, registration,
            // registration city or crop. Their columns then come out NULL and feed the fallbacks
            // above.
            sql.AppendLine("LEFT JOIN TAB_Funcionarios fun ON nt.CodVendedor = fun.Cod");
            sql.AppendLine("LEFT JOIN TAB_ClientesInscricoes cliIns ON nt.CodClientesInscricoes = cliIns.Cod");
            sql.AppendLine("LEFT JOIN TAB_Cidades cidIns ON cidIns.Cod = cliIns.CodCidades");
            sql.AppendLine("LEFT JOIN TAB_Culturas cul ON cul.Cod = it.CodCulturas");
            // Computes the sale date once per note: DataEmissaoOriginal when it is set, otherwise
            // DataEmissao.
            sql.AppendLine("OUTER APPLY (");
            sql.AppendLine("    SELECT");
            sql.AppendLine("        CASE");
            sql.AppendLine("            WHEN ISNULL(nt.DataEmissaoOriginal, '') = '' THEN nt.DataEmissao");
            sql.AppendLine("            ELSE nt.DataEmissaoOriginal");
            sql.AppendLine("        END AS data_ven");
            sql.AppendLine("    FROM TAB_Notas AS nt2");
            sql.AppendLine("    WHERE nt.Cod = nt2.Cod");
            sql.AppendLine(") AS oa_data_ven");

            sql.AppendLine(" WHERE ");
            // With the default null argument the code becomes NULL, and the query returns nothing.
            sql.AppendLine("    nt.CodEmpresas = " + CodigoSeguro(codi_rev));
            // Style 103 reads the text as dd/mm/yyyy, so FormatHelper.Data must produce that
            // layout for both bounds. Both bounds are inclusive.
            sql.AppendLine("    AND oa_data_ven.data_ven >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            sql.AppendLine("    AND oa_data_ven.data_ven <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            // Sorts by the select-list aliases, so date first and then note number.
            sql.AppendLine("    ORDER BY");
            sql.AppendLine("        data_ven,");
            sql.AppendLine("        nume_ven;");

            return sql.ToString();
        }

        #endregion

        #region Billing
        /// <summary>
        /// Notas Consolidadas de Entradas/Saidas
        /// </summary>
        public static string Billing(string codi_rev, DateTime? dataInicial, DateTime? dataFinal)
        {
            StringBuilder sql = new StringBuilder();
            // The outer query sums the item rows of the inner query into one row per company,
            // month, year, CFOP, description and sign.
            sql.AppendLine("SELECT");
            sql.AppendLine("    CONVERT(VARCHAR(20), codi_rev) AS codi_rev,");
            sql.AppendLine("    CONVERT(INTEGER, mes_ven) AS mes_ven,");
            sql.AppendLine("    CONVERT(INTEGER, ano_ven) AS ano_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(20), CFOP) AS oper_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(4), CFOP) AS cfop_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(60), desc_ven) AS desc_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(1), sina_ven) AS sina_ven,");
            sql.AppendLine("    CONVERT(NUMERIC(18,4), SUM(volu_ven)) AS volu_ven,");
            sql.AppendLine("    CONVERT(NUMERIC(18,4), SUM(vdef_ven)) AS vdef_ven,");
            sql.AppendLine("    CONVERT(NUMERIC(18,4), SUM(vind_ven)) AS vind_ven");
            sql.AppendLine("FROM (");
            // The inner query gives one row per note item, with the same net value placed into
            // three columns under different conditions.
            sql.AppendLine("    SELECT");
            sql.AppendLine("        nt.CodEmpresas AS codi_rev,");
            sql.AppendLine("        MONTH(nt.DataEmissao) AS mes_ven,");
            sql.AppendLine("        YEAR(nt.DataEmissao) AS ano_ven,");
            sql.AppendLine("        REPLACE(it.CFOP, '.', '') AS CFOP,");
            // The description set for the CFOP in the integration settings wins. Otherwise the
            // nature's grouping is used, and then its description, cut to 60 characters.
            sql.AppendLine("        CASE");
            sql.AppendLine("            WHEN ISNULL(cfCfop.DescricaoOperacao, '') != '' THEN cfCfop.DescricaoOperacao");
            sql.AppendLine("            ELSE CONVERT(VARCHAR(60), ISNULL(NULLIF(nat.Agrupamento, ''), nat.Descricao))");
            sql.AppendLine("        END AS desc_ven,");
            sql.AppendLine("        CASE nat.Tipo");
            sql.AppendLine("            WHEN 0 THEN CONVERT(VARCHAR(1), 'E')");
            sql.AppendLine("            ELSE CONVERT(VARCHAR(1), 'S')");
            sql.AppendLine("        END AS sina_ven,");
            // Same net formula as pliq_ivn in Invoice. For unit 20, quantity 2 and discount 4: 40
            // − 4 = 36.
            sql.AppendLine("        ISNULL(");
            sql.AppendLine("            ISNULL(it.ValorDespesas, 0)");
            sql.AppendLine("            + ISNULL(it.ValorFrete, 0)");
            sql.AppendLine("            + ISNULL(it.ValorSubstituicaoTributaria, 0)");
            sql.AppendLine("            + ISNULL(it.ValorIPI, 0)");
            sql.AppendLine("            + ISNULL(it.ValorAcrescimo, 0)");
            sql.AppendLine("            - ISNULL(it.ValorDesconto, 0)");
            sql.AppendLine("            + (ISNULL(it.ValorUnitario, 0) * ISNULL(it.QuantidadeLiquida, 1)),");
            sql.AppendLine("        0) AS volu_ven,");
            // Counts the net value only when the product's receituario flag is 1; otherwise it
            // adds 0. The 36 above goes to vdef_ven only for such a product.
            sql.AppendLine("        CASE");
            sql.AppendLine("            WHEN ISNULL(prod.receituario, 0) = 1 THEN ISNULL(");
            sql.AppendLine("                ISNULL(it.ValorDespesas, 0)");
            sql.AppendLine("                + ISNULL(it.ValorFrete, 0)");
            sql.AppendLine("                + ISNULL(it.ValorSubstituicaoTributaria, 0)");
            sql.AppendLine("                + ISNULL(it.ValorIPI, 0)");
            sql.AppendLine("                + ISNULL(it.ValorAcrescimo, 0)");
            sql.AppendLine("                - ISNULL(it.ValorDesconto, 0)");
            sql.AppendLine("                + (ISNULL(it.ValorUnitario, 0) * ISNULL(it.QuantidadeLiquida, 1)),");
            sql.AppendLine("            0)");
            sql.AppendLine("            ELSE 0");
            sql.AppendLine("        END AS vdef_ven,");
            // Counts the net value only when the note's customer is listed in the integration
            // settings with Tipo 2.
            sql.AppendLine("        CASE");
            sql.AppendLine("            WHEN nt.CodClientes IN (SELECT CodClientes FROM TAB_ConfiguracaoIntegracaoFornecedoresViews WHERE Tipo = 2) THEN ISNULL(");
            sql.AppendLine("                ISNULL(it.ValorDespesas, 0)");
            sql.AppendLine("                + ISNULL(it.ValorFrete, 0)");
            sql.AppendLine("                + ISNULL(it.ValorSubstituicaoTributaria, 0)");
            sql.AppendLine("                + ISNULL(it.ValorIPI, 0)");
            sql.AppendLine("                + ISNULL(it.ValorAcrescimo, 0)");
            sql.AppendLine("                - ISNULL(it.ValorDesconto, 0)");
            sql.AppendLine("                + (ISNULL(it.ValorUnitario, 0) * ISNULL(it.QuantidadeLiquida, 1)),");
            sql.AppendLine("            0)");
            sql.AppendLine("            ELSE 0");
            sql.AppendLine("        END AS vind_ven");
            // Unlike the other queries, no supplier CTE is joined here, so items of every product
            // count as long as the nature is flagged. The inner join to TAB_ProdutosGrupos drops
            // products without a matching group.
            sql.AppendLine("    FROM TAB_Notas nt");
            sql.AppendLine("    INNER JOIN TAB_NotasItens it ON it.CodNotas = nt.Cod");
            sql.AppendLine("    INNER JOIN TAB_Produtos prod ON prod.Cod = it.CodProdutos");
            sql.AppendLine("    INNER JOIN TAB_ProdutosGrupos grp ON prod.CodProdutosGrupos = grp.Cod");
            sql.AppendLine("    INNER JOIN TAB_NaturezaOperacao nat ON nt.CodNaturezaOperacao = nat.Cod");
            // Joins on the raw CFOP, dots included, while the output uses the stripped form.
            sql.AppendLine("    LEFT JOIN TAB_ConfiguracaoIntegracaoCFOPViews cfCfop ON it.CFOP = cfCfop.CFOP");
            sql.AppendLine("    WHERE");
            // Only notes with status 'N' whose nature has IntegrarBasf = 1 count. The period uses
            // DataEmissao, not the original date that Invoice prefers.
            sql.AppendLine("        nt.Situacao = 'N'");
            sql.AppendLine("        AND nat.IntegrarBasf = 1");
            // Same dd/mm/yyyy precondition as in Invoice; both bounds are inclusive.
            sql.AppendLine("        AND nt.DataEmissao >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            sql.AppendLine("        AND nt.DataEmissao <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            sql.AppendLine("        AND nt.CodEmpresas = " + CodigoSeguro(codi_rev));
            sql.AppendLine(") AS Dados");
            // The group keys must match the non-aggregated columns of the outer select. Adding a
            // column there means adding it here too.
            sql.AppendLine("GROUP BY");
            sql.AppendLine("    codi_rev,");
            sql.AppendLine("    mes_ven,");
            sql.AppendLine("    ano_ven,");
            sql.AppendLine("    CFOP,");
            sql.AppendLine("    desc_ven,");
            sql.AppendLine("    sina_ven");
            // Orders by month and then year, so within one result the months of different years
            // are interleaved.
            sql.AppendLine("ORDER BY");
            sql.AppendLine("    mes_ven,");
            sql.AppendLine("    ano_ven;");

            return sql.ToString();
        }
        #endregion
        
        #region Stock
        /// <summary>
        /// Posição de Estoque do Fabricante
        /// </summary>
        public static string Stock(string codi_rev, DateTime? dataInicial, DateTime? dataFinal)
        {
            StringBuilder sql = new StringBuilder();
            // Same supplier CTE as in Invoice, followed by the calendar CTE.
            sql.Append(" WITH " + ImplantaHelper.RetornaCTEProdutosFornecedores(TipoFornecedorAgrotoxico.Basf));
            // CTE_Datas must expose a dataAtual column, since it is used both as the stock date
            // and as the cutoff of the balance lookups.
            sql.AppendLine(", " + ImplantaHelper.RetornaCTEDatas());
            // The joins give one row per day and per Kardex entry. DISTINCT collapses them to one
            // row per day, company, product and batch, because every other column depends only on
            // those keys.
            sql.AppendLine("SELECT DISTINCT");
            sql.AppendLine("    CONVERT(VARCHAR(20), kar.CodEmpresas) AS codi_rev,");
            sql.AppendLine("    CONVERT(VARCHAR(20), CTE_ProdutosFornecedores.CodClientes) AS codi_fab,");
            sql.AppendLine("    CONVERT(VARCHAR(20), prod.Cod) AS codi_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(14), (SELECT TOP 1 br.CodigoBarra");
            sql.AppendLine("                          FROM TAB_ProdutosCodigoBarra br");
            sql.AppendLine("                          WHERE br.CodProdutos = prod.Cod");
            sql.AppendLine("                         )) AS barr_pro,");
            // Style 126 is ISO 8601; the value is reduced to a date.
            sql.AppendLine("    CONVERT(DATE, CTE_Datas.dataAtual, 126) AS date_pro,");
            // An empty batch is output as NULL. The lookups below still compare the raw kar.Lote,
            // so an empty batch matches only empty-batch entries.
            sql.AppendLine("    CONVERT(VARCHAR(20), NULLIF(kar.Lote, '')) AS lote_pro,");
            // This SQL comment is safe only because AppendLine ends the line; with Append it would
            // comment out the next column.
            sql.AppendLine("    -- Pega a quantidade atual do estoque na data, do lote.");
            // Takes the balance of the batch as of the day, from the newest entry by Cod and then
            // Data on or before that date. A batch with no entry yet gives 0. A NULL batch
            // matches the NULL batch rows.
            sql.AppendLine("    CONVERT(NUMERIC(18,3), ISNULL((SELECT TOP 1 k1.EstoqueAtual");
            sql.AppendLine("                                   FROM TAB_Kardex k1");
            sql.AppendLine("                                   WHERE k1.CodProdutos = kar.CodProdutos");
            sql.AppendLine("                                     AND (k1.Lote = kar.Lote OR (k1.Lote IS NULL AND kar.Lote IS NULL))");
            sql.AppendLine("                                     AND k1.CodEmpresas = kar.CodEmpresas");
            sql.AppendLine("                                     AND k1.TipoEstoque = kar.TipoEstoque");
            sql.AppendLine("                                     AND k1.Data <= CTE_Datas.dataAtual");
            sql.AppendLine("                                   ORDER BY k1.Cod DESC, k1.Data DESC");
            sql.AppendLine("                                  ), 0)) AS qtde_pro,");
            sql.AppendLine("");
            // These quantity columns are always 0, as is cuen_pro below.
            sql.AppendLine("    CONVERT(NUMERIC(18,3), 0) AS qtdi_pro,");
            sql.AppendLine("    CONVERT(NUMERIC(18,3), 0) AS qttr_pro,");
            sql.AppendLine("    CONVERT(NUMERIC(18,3), 0) AS qtbl_pro,");
            sql.AppendLine("    -- Pega o custo médio atual na data, do lote.");
            // Repeats the lookup used for qtde_pro, so quantity and average cost come from the
            // same Kardex entry. A change to one filter or order must be made in both.
            sql.AppendLine("    CONVERT(NUMERIC(18,4), ISNULL((SELECT TOP 1 k1.CustoMedio");
            sql.AppendLine("                                   FROM TAB_Kardex k1");
            sql.AppendLine("                                   WHERE k1.CodProdutos = kar.CodProdutos");
            sql.AppendLine("                                     AND (k1.Lote = kar.Lote OR (k1.Lote IS NULL AND kar.Lote IS NULL))");
            sql.AppendLine("                                     AND k1.CodEmpresas = kar.CodEmpresas");
            sql.AppendLine("                                     AND k1.TipoEstoque = kar.TipoEstoque");
            sql.AppendLine("                                     AND k1.Data <= CTE_Datas.dataAtual");
            sql.AppendLine("                                   ORDER BY k1.Cod DESC, k1.Data DESC");
            sql.AppendLine("                                  ), 0)) AS cmed_pro,");
            sql.AppendLine("    CONVERT(NUMERIC(18,4), 0) AS cuen_pro");
            // The comma join crosses every calendar day with every supplier product, so each batch
            // gets a row for every day in the period, even before its first entry.
            sql.AppendLine("FROM CTE_Datas, TAB_Produtos AS prod");
            sql.AppendLine("INNER JOIN CTE_ProdutosFornecedores ON prod.Cod = CTE_ProdutosFornecedores.CodProdutos");
            sql.AppendLine("INNER JOIN TAB_Kardex kar ON kar.CodProdutos = prod.Cod");
            // Only stock type 1 is read, and the lookups inherit it through kar.TipoEstoque.
            sql.AppendLine("WHERE kar.TipoEstoque = 1");
            // The calendar days are limited to the dd/mm/yyyy bounds, inclusive.
            sql.AppendLine("    AND CTE_Datas.DataAtual >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            sql.AppendLine("    AND CTE_Datas.DataAtual <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            sql.AppendLine("    AND kar.CodEmpresas = " + CodigoSeguro(codi_rev));

            // Sorted by day, then product, then company.
            sql.AppendLine("ORDER BY");
            sql.AppendLine("    date_pro,");
            sql.AppendLine("    codi_pro,");
            sql.AppendLine("    codi_rev");
            // MAXRECURSION 0 lifts SQL Server's default limit of 100 recursion levels for the CTEs
            // of this statement.
            sql.AppendLine("OPTION (MAXRECURSION 0);");

            return sql.ToString();
        }
        #endregion

        #region Financial And Receiving
        /// <summary>
        /// Financeiro e Recebimento
        /// </summary>
        public static string FinancialAndReceiving(string codi_rev)
        {
            StringBuilder sql = new StringBuilder();
            // Same supplier CTE, used here only to keep customers who bought at least one of its
            // products.
            sql.Append(" WITH " + ImplantaHelper.RetornaCTEProdutosFornecedores(TipoFornecedorAgrotoxico.Basf));
            // DISTINCT leaves one row per customer, however many notes or items link them.
            sql.AppendLine("SELECT DISTINCT");
            sql.AppendLine("    CONVERT(VARCHAR(20), cli.Cod) AS codi_cli,");
            // Person type 0, or NULL, gives the CPF and 1 gives the CNPJ. Any other value gives
            // NULL, because the CASE has no ELSE.
            sql.AppendLine("    CONVERT(VARCHAR(14), CASE ISNULL(cli.TipoPessoa, 0) ");
            sql.AppendLine("        WHEN 0 THEN CONVERT(VARCHAR(14), cli.CPF)");
            sql.AppendLine("        WHEN 1 THEN CONVERT(VARCHAR(14), cli.CNPJ)");
            sql.AppendLine("    END) AS cnpj_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(65), cli.Descricao) AS nome_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(60), cli.Endereco) AS enco_cli,");
            // Number and complement are always NULL in this dataset.
            sql.AppendLine("    CONVERT(VARCHAR(10), NULL) AS nume_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(40), cli.Bairro) AS bair_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(60), NULL) AS comp_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(9), dbo.FUN_SomenteNumeros(cli.CEP)) AS cepc_cli,");
            sql.AppendLine("    CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_cli");
            sql.AppendLine("FROM TAB_Clientes AS cli");
            // Only notes of the models listed in the IN clause link a customer.
            sql.AppendLine("INNER JOIN TAB_Notas AS nt ON nt.CodClientes = cli.Cod AND nt.Modelo IN('55','65','2D','01')");
            sql.AppendLine("INNER JOIN TAB_NotasItens AS it ON nt.Cod = it.CodNotas");
            sql.AppendLine("INNER JOIN CTE_ProdutosFornecedores ON it.CodProdutos = CTE_ProdutosFornecedores.CodProdutos");
            sql.AppendLine("INNER JOIN TAB_Cidades AS cid ON cli.CodCidades = cid.Cod");
            // Has no date filter, so every matching note of the company counts, whatever its date.
            // The result is ordered by customer name.
            sql.AppendLine("WHERE nt.CodEmpresas = " + CodigoSeguro(codi_rev));
            sql.AppendLine("ORDER BY nome_cli");
            return sql.ToString();
        }
        #endregion
    }
}
