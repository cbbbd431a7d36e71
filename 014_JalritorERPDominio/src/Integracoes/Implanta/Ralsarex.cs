/*
 * Builds SQL Server query text that exports one company's data under the Ralsarex supplier type:
 * the company record, invoice items, monthly billing totals, daily stock and order items. Each
 * public method fills a StringBuilder in the same order: first the CTE text from ImplantaHelper,
 * then a SELECT that joins those CTEs by name. It returns the string for the caller to run, so
 * nothing is executed here and no state is shared between calls. The company code goes through
 * CodigoSeguro before it is concatenated. The date bounds are formatted by FormatHelper.Data and
 * parsed in SQL with style 103.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;

namespace Jalritor.ERP.Dominio.Integracoes.Implanta
{
    public static class Ralsarex
    {
        /// <summary>
        /// Turns the company code into the text placed in the WHERE clauses. The value is parsed as
        /// a long and printed back, so only an integer's digits and sign reach the SQL. Anything
        /// that doesn't parse, including null, empty or "12a", becomes the literal NULL.
        /// </summary>
        private static string CodigoSeguro(string codi_rev)
        {
            long codigo;
            // Examples: "0042" becomes "42", and " 7 " becomes "7" because the default integer
            // style allows surrounding spaces. "abc" becomes NULL, and a comparison such as
            // emp.Cod = NULL is never true under the default ANSI_NULLS setting, so the query
            // returns no rows instead of failing.
            return long.TryParse(codi_rev, out codigo) ? codigo.ToString() : "NULL";
        }

        #region Distribuidor
        /// <summary>
        /// Returns a query for one company's identification row: code, legal name, trade name,
        /// state registration, CNPJ and the CodCidadeIBGE of its city.
        /// </summary>
        public static string Distributor(string codi_rev)
        {
            var sql = new System.Text.StringBuilder();
            // The CTE text goes first because the SELECT below joins CTE_EmpresasIntegracao by
            // name, and a CTE is visible only within the statement that defines it.
            sql.Append(ImplantaHelper.RetornaCTEEmpresasIntegracao(TipoFornecedorAgrotoxico.Ralsarex));

            sql.AppendLine(" SELECT ");
            sql.AppendLine("     CONVERT(VARCHAR(20), emp.Cod) AS codi_rev, ");
            sql.AppendLine("     CONVERT(VARCHAR(60), emp.RazaoSocial) AS raza_rev, ");
            // ISNULL turns a missing trade name or state registration into an empty string, while
            // a missing legal name or CNPJ passes through as NULL.
            sql.AppendLine("     CONVERT(VARCHAR(60), ISNULL(emp.Descricao, '')) AS fant_rev, ");
            sql.AppendLine("     CONVERT(VARCHAR(20), ISNULL(emp.InscricaoEstadual, '')) AS insc_rev, ");
            sql.AppendLine("     CONVERT(VARCHAR(14), emp.CNPJ) AS cnpj_rev, ");
            // CHAR(7) pads a shorter code with trailing spaces to seven characters.
            sql.AppendLine("     CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_rev ");
            sql.AppendLine(" FROM TAB_Empresas AS emp ");

            // Both joins are inner joins, so a company whose city row is missing, or that the CTE
            // does not list, produces an empty result.
            sql.AppendLine(" INNER JOIN TAB_Cidades AS cid ON emp.CodCidades = cid.Cod ");
            sql.AppendLine(" INNER JOIN CTE_EmpresasIntegracao AS empRalsarex ON empRalsarex.CodEmpresas = emp.Cod ");
            // With a code that fails to parse, this reads "emp.Cod = NULL", which matches nothing.
            sql.AppendLine(" WHERE emp.Cod = " + CodigoSeguro(codi_rev) + "; ");

            return sql.ToString();
        }
        #endregion

        #region Venda

        /// <summary>
        /// Builds one row per invoice item and batch for one company and date range. Only supplier
        /// products and operations flagged IntegrarRalsarex are included. Dates are compared as DATE,
        /// so both ends of the range are inclusive.
        /// </summary>
        public static string Invoice(string codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            // SUM is used only for the gross and net values, so every other selected column must
            // be repeated in the GROUP BY below.
            var sql = new System.Text.StringBuilder();
            sql.Append(ImplantaHelper.RetornaCTEEmpresasIntegracao(TipoFornecedorAgrotoxico.Ralsarex));
            // The leading comma adds the product CTE to the same WITH list as the company CTE, so
            // the single SELECT that follows can join both.
            sql.AppendLine("," + ImplantaHelper.RetornaCTEProdutosFornecedores(TipoFornecedorAgrotoxico.Ralsarex));

            sql.AppendLine("SELECT ");

            sql.AppendLine("    CONVERT(VARCHAR(20), nt.Cod) AS codi_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(20), nt.CodEmpresas) AS codi_rev,");
            sql.AppendLine("    CONVERT(VARCHAR(20), CTE_ProdutosFornecedores.CodClientes) AS codi_fab,");
            sql.AppendLine("    CONVERT(VARCHAR(20), nt.NumeroNota) AS nume_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(20), nt.Serie) AS seri_ven,");
            // An invoice whose NFeID is NULL or empty still gets a key, the fixed text
            // 'registroSemId', so this column is never NULL.
            sql.AppendLine("    CONVERT(VARCHAR(44), CASE WHEN ISNULL(nt.NFeID,'') <> '' THEN nt.NFeID ELSE 'registroSemId' END) AS chav_ven, ");
            sql.AppendLine("    CONVERT(VARCHAR(1), nat.FinalidadeNFe) AS fina_ven,");
            // Style 23 formats the date as yyyy-mm-dd, which also makes the text sort in date
            // order.
            sql.AppendLine("    CONVERT(VARCHAR(10), oa_data_ven.data_ven, 23) AS data_ven,");
            // The due date is the latest payment date of the invoice. With no payment rows it
            // falls back to the issue date.
            sql.AppendLine("    CONVERT(VARCHAR(10), ISNULL((SELECT TOP 1 pag.Data FROM TAB_NotasFormasPagamento AS pag");
            sql.AppendLine("                                 WHERE pag.codNotas = nt.cod ORDER BY pag.Data DESC), nt.DataEmissao), 23) AS datv_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(20), ");
            // For an invoice with an origin (CodNotaOrigem > 0), the value is this invoice's
            // number, a dot and the origin invoice's series. For example, number 1500 with origin
            // series '2' gives '1500.2', and a NULL series makes the whole concatenation NULL.
            // Otherwise the value is the order's NumeroOrigem, with an empty value turned into
            // NULL.
            sql.AppendLine("				    CASE WHEN ISNULL(nt.CodNotaOrigem, 0) > 0 THEN CAST(nt.NumeroNota AS VARCHAR(20)) ");
            sql.AppendLine("											       + '.' + (");
            sql.AppendLine("																       SELECT nt2.Serie FROM TAB_Notas AS nt2 ");
            sql.AppendLine("																       WHERE nt2.Cod = nt.CodNotaOrigem) ");
            sql.AppendLine("				             ELSE NULLIF((SELECT ped.NumeroOrigem FROM TAB_Pedidos AS ped ");
            sql.AppendLine("                                      WHERE ped.Cod = it.CodPedidos),'') ");
            sql.AppendLine("			            END) AS orig_ven, ");
            // The payment subqueries here and below take TOP 1 without ORDER BY, so when an
            // invoice has several payment rows, the row used is whichever one the server returns
            // first.
            sql.AppendLine("    CONVERT(VARCHAR(20), (SELECT TOP 1 pag.Tipo FROM TAB_NotasFormasPagamento AS pag WHERE pag.codNotas = nt.cod)) AS codi_con,");
            // Payment types 1 to 7 map to fixed labels. Any other code, and an invoice without
            // payments, gives NULL.
            sql.AppendLine("    CONVERT(VARCHAR(60), CASE (SELECT TOP 1 pag.Tipo FROM TAB_NotasFormasPagamento AS pag WHERE pag.codNotas = nt.cod) ");
            sql.AppendLine("        WHEN 1 THEN 'Dinheiro' ");
            sql.AppendLine("        WHEN 2 THEN 'Cheque' ");
            sql.AppendLine("        WHEN 3 THEN 'Cartao' ");
            sql.AppendLine("        WHEN 4 THEN 'Boleto' ");
            sql.AppendLine("        WHEN 5 THEN 'A Prazo' ");
            sql.AppendLine("        WHEN 6 THEN 'Credito/Adiantamento' ");
            sql.AppendLine("        WHEN 7 THEN 'Devolucao' ");
            sql.AppendLine("        ELSE NULL ");
            sql.AppendLine("    END) AS desc_con,");
            // tipo_con is filled only when the invoice has a payment type above 0: 'P' when
            // nt.Tipo is 0 and 'R' for any other value.
            sql.AppendLine("    CONVERT(VARCHAR(60), CASE WHEN (SELECT TOP 1 pag.Tipo FROM TAB_NotasFormasPagamento AS pag WHERE pag.codNotas = nt.cod) > 0 THEN ");
            sql.AppendLine("        CASE nt.Tipo WHEN 0 THEN 'P' ELSE 'R' END ");
            sql.AppendLine("        ELSE NULL ");
            sql.AppendLine("    END) AS tipo_con,");
            // The average term comes from v_notasPrazoMedio and defaults to 1 when the view has no
            // row for the invoice. It is NULL when there is no positive payment type, and the
            // number is converted to text.
            sql.AppendLine("    CONVERT(VARCHAR(60), CASE WHEN (SELECT TOP 1 pag.Tipo FROM TAB_NotasFormasPagamento pag WHERE pag.codNotas = nt.cod) > 0 THEN ");
            sql.AppendLine("        ISNULL((SELECT TOP 1 v.prazoMedio FROM v_notasPrazoMedio AS v WHERE v.Cod = nt.cod), 1) ");
            sql.AppendLine("        ELSE NULL ");
            sql.AppendLine("    END) AS praz_con,");
            sql.AppendLine("    CONVERT(VARCHAR(20), dbo.FUN_SomenteNumeros(it.CFOP)) AS oper_ven,");
            // A description configured for the CFOP in TAB_ConfiguracaoIntegracaoCFOPViews takes
            // precedence. Otherwise the operation nature's description is used.
            sql.AppendLine("    CONVERT(VARCHAR(60), CASE WHEN ISNULL(cfop.DescricaoOperacao, '') != ''");
            sql.AppendLine("         THEN cfop.DescricaoOperacao");
            sql.AppendLine("         ELSE CONVERT(VARCHAR(60), nat.Descricao)");
            sql.AppendLine("    END) AS desc_opr,");
            // nat.Tipo 0 gives 'E'. Every other value, NULL included, gives 'S'.
            sql.AppendLine("    CONVERT(VARCHAR(1), CASE nat.Tipo");
            sql.AppendLine("        WHEN 0 THEN 'E'");
            sql.AppendLine("        ELSE 'S'");
            sql.AppendLine("    END) AS sina_opr,");
            // Dots are removed and the result is cut to four characters; for example, '5.102'
            // becomes '5102'.
            sql.AppendLine("    CONVERT(VARCHAR(4), Replace(it.Cfop, '.', '')) AS cfop_ven,");
            // Only situation 'N' maps to 'A'. Every other value, NULL included, maps to 'C', so
            // invoices in other situations are still exported with that flag.
            sql.AppendLine("    CONVERT(VARCHAR(1), CASE nt.Situacao");
            sql.AppendLine("        WHEN 'N' THEN 'A'");
            sql.AppendLine("        ELSE 'C'");
            sql.AppendLine("    END) AS stat_ven,");
            // dest_ven takes the CPF when it is non-empty and the CNPJ otherwise, while cnpj_cli
            // below chooses by TipoPessoa. The two can therefore differ when both documents are
            // filled.
            sql.AppendLine("    CONVERT(VARCHAR(14), CASE ISNULL(cli.CPF, '') WHEN ''");
            sql.AppendLine("        THEN CONVERT(VARCHAR(14), cli.CNPJ)");
            sql.AppendLine("        ELSE CONVERT(VARCHAR(14), cli.CPF)");
            sql.AppendLine("    END) AS dest_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(20), cli.Cod) AS codi_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(14), CASE cli.TipoPessoa");
            sql.AppendLine("        WHEN 0 THEN cli.CPF");
            sql.AppendLine("        ELSE cli.Cnpj");
            sql.AppendLine("    END) AS cnpj_cli,");
            // The registration falls back in this order: the client's own InscricaoEstadual, then
            // the first row of TAB_ClientesInscricoes, then the text 'ISENTO'.
            sql.AppendLine("    CONVERT(VARCHAR(20), CASE WHEN ISNULL(cli.InscricaoEstadual, '') <> '' ");
            sql.AppendLine("         THEN cli.InscricaoEstadual ");
            sql.AppendLine("         ELSE ISNULL((SELECT TOP 1 Inscricao FROM TAB_ClientesInscricoes WHERE CodClientes = cli.cod), 'ISENTO') ");
            sql.AppendLine("    END) AS insc_cli, ");
            sql.AppendLine("    CONVERT(VARCHAR(65), cli.Descricao) AS nome_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(60), cli.Endereco) AS enco_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(10), cli.EnderecoNumero) AS nume_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(40), cli.Bairro) AS bair_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(60), NULLIF(cli.EnderecoComplemento, '')) AS comp_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(9), dbo.FUN_SomenteNumeros(cli.CEP)) AS cepc_cli,");
            sql.AppendLine("    CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_cli,");
            sql.AppendLine("    CONVERT(CHAR(7), ");
            sql.AppendLine("        CASE");
            // The city of the delivery address chosen on the invoice is used when that address has
            // a city. Otherwise the client's own city is used.
            sql.AppendLine("            WHEN ISNULL(cliEnd.CodCidades, 0) > 0 THEN cidEnd.CodCidadeIBGE");
            sql.AppendLine("            ELSE cid.CodCidadeIBGE");
            sql.AppendLine("    END) AS muni_ivn,");
            sql.AppendLine("    CONVERT(VARCHAR(20), it.CodProdutos) AS codi_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(8), prod.NCM) AS ncmp_pro,");
            // Only one barcode is exported even if the product has several, and it is cut to 14
            // characters.
            sql.AppendLine("    CONVERT(VARCHAR(14), (");
            sql.AppendLine("            SELECT TOP 1 bar.CodigoBarra");
            sql.AppendLine("            FROM TAB_ProdutosCodigoBarra bar");
            sql.AppendLine("            WHERE bar.CodProdutos = prod.Cod");
            sql.AppendLine("    )) AS barr_pro,");
            // cind_pro, trat_pro and npis_ved are always NULL; they only keep their place and type
            // in the column layout.
            sql.AppendLine("    CONVERT(VARCHAR(60), NULL) AS cind_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(20), NULLIF(lote.Lote, '')) AS lote_ivn,");
            sql.AppendLine("    CONVERT(VARCHAR(60), NULL) AS trat_pro,");
            // ICMS is scaled by the batch's share of the item. Example: ICMS of 100 on an item of
            // 120 units with a batch of 30 gives 100 × 30 / 120 = 25. When there is no batch row,
            // or the batch quantity is 0, the full value is kept.
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), (");
            sql.AppendLine("        ISNULL(it.ValorICM, 0)");
            sql.AppendLine("        ) * CASE ISNULL(lote.Quantidade,0)");
            sql.AppendLine("              WHEN 0 THEN 1");
            sql.AppendLine("              ELSE lote.Quantidade / it.QuantidadeLiquida");
            sql.AppendLine("          END");
            sql.AppendLine("    ) AS trib_ivn,");
            sql.AppendLine("    CONVERT(VARCHAR(20), NULLIF(it.CodCulturas, 0)) AS codi_cul,");
            sql.AppendLine("    CONVERT(VARCHAR(60), cul.Descricao) AS desc_cul,");
            // The gross value is the unit price times the batch quantity, or times the item
            // quantity when there is no batch or its quantity is 0; for example, 10 × 40 = 400.
            // Because the GROUP BY includes the batch and its quantity, SUM merges only rows that
            // are equal on every grouped column.
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), SUM(");
            sql.AppendLine("        ISNULL(it.ValorUnitario, 0)");
            sql.AppendLine("        * CASE ISNULL(lote.Quantidade,0)");
            sql.AppendLine("            WHEN 0 THEN ISNULL(it.QuantidadeLiquida, 1)");
            sql.AppendLine("            ELSE lote.Quantidade");
            sql.AppendLine("        END)");
            sql.AppendLine("    ) AS pbru_ivn,");
            // The net value adds the item's extra charges scaled by the batch share, subtracts the
            // scaled discount and abatement, and adds the unit price times the quantity. Example:
            // extras 50, discount 20, unit price 10 and a batch of 40 out of 100 give 50 × 0.4 −
            // 20 × 0.4 + 10 × 40 = 20 − 8 + 400 = 412. Here only a missing batch row counts as no
            // batch. A batch with quantity 0 therefore scales the extras and deductions to 0 and
            // adds 0 for the price term.
            sql.AppendLine("    CONVERT(NUMERIC(18, 4),");
            sql.AppendLine("        SUM((ISNULL(it.ValorDespesas, 0) ");
            sql.AppendLine("            + ISNULL(it.ValorFrete, 0) ");
            sql.AppendLine("            + ISNULL(it.ValorSubstituicaoTributaria, 0) ");
            sql.AppendLine("            + ISNULL(it.ValorIPI, 0) ");
            sql.AppendLine("            + ISNULL(it.ValorAcrescimo, 0)) * CASE WHEN lote.Quantidade IS NULL THEN 1");
            sql.AppendLine("                ELSE CONVERT(NUMERIC(19, 4), lote.Quantidade) / CONVERT(NUMERIC(19, 4), it.QuantidadeLiquida) END");
            // Expenses, freight, ST, IPI and surcharge, discount and abatement are scaled by the
            // batch share. The casts to NUMERIC(19,4) make the share a decimal division regardless
            // of the column types. Example: a discount of 20 on a batch of 40 out of 100 subtracts
            // 20 × 0.4 = 8.
            sql.AppendLine("            - ISNULL(CONVERT(NUMERIC(19, 4), it.ValorDesconto) * CASE WHEN lote.Quantidade IS NULL THEN 1");
            sql.AppendLine("                ELSE CONVERT(NUMERIC(19, 4), lote.Quantidade) / CONVERT(NUMERIC(19, 4), it.QuantidadeLiquida) END, 0) ");
            sql.AppendLine("            - ISNULL(CONVERT(NUMERIC(19, 4), it.ValorAbatimento) * CASE WHEN lote.Quantidade IS NULL THEN 1");
            sql.AppendLine("                ELSE CONVERT(NUMERIC(19, 4), lote.Quantidade) / CONVERT(NUMERIC(19, 4), it.QuantidadeLiquida) END, 0)");
            sql.AppendLine("            + (ISNULL(it.ValorUnitario, 0)");
            sql.AppendLine("                * (CASE WHEN lote.Quantidade IS NULL THEN ISNULL(it.QuantidadeLiquida, 1)");
            sql.AppendLine("                    ELSE ISNULL(lote.Quantidade, 1) END)");
            sql.AppendLine("            )) ");
            sql.AppendLine("    ) AS pliq_ivn,");
            // The quantity follows the same rule as the gross value: the batch quantity, else the
            // item quantity, else 1.
            sql.AppendLine("    CONVERT(NUMERIC(18, 3), CASE ISNULL(lote.Quantidade,0)");
            sql.AppendLine("            WHEN 0 THEN ISNULL(it.QuantidadeLiquida, 1)");
            sql.AppendLine("            ELSE lote.Quantidade");
            sql.AppendLine("        END ) AS qtde_ivn,");
            // Seller columns come from a left join, so an invoice whose CodVendedor has no
            // TAB_Funcionarios row is still exported, with NULL name, CPF and birth date.
            sql.AppendLine("    CONVERT(VARCHAR(20), nt.CodVendedor)  AS codi_ved,");
            sql.AppendLine("    CONVERT(VARCHAR(60), func.Descricao) AS nome_ved,");
            sql.AppendLine("    CONVERT(VARCHAR(14), func.CPF) AS cpfc_ved,");
            sql.AppendLine("    CONVERT(VARCHAR(10), func.DataNascimento, 23) AS nasc_ved,");
            sql.AppendLine("    CONVERT(VARCHAR(11), NULL) AS npis_ved");
            // Each inner join drops items that lack the matching row: the invoice, its operation
            // nature, client, client city, product or product group. It also drops items whose
            // company is not in CTE_EmpresasIntegracao or whose product is not in
            // CTE_ProdutosFornecedores.
            sql.AppendLine(" FROM TAB_NotasItens AS it");
            sql.AppendLine(" INNER JOIN TAB_Notas AS nt ON nt.Cod = it.CodNotas");
            sql.AppendLine(" INNER JOIN CTE_EmpresasIntegracao AS empRalsarex ON empRalsarex.CodEmpresas = nt.CodEmpresas ");
            sql.AppendLine(" INNER JOIN CTE_ProdutosFornecedores ON CTE_ProdutosFornecedores.CodProdutos = it.CodProdutos");
            sql.AppendLine(" INNER JOIN TAB_NaturezaOperacao AS nat ON nt.CodNaturezaOperacao = nat.Cod");
            sql.AppendLine(" INNER JOIN TAB_Clientes AS cli ON nt.CodClientes = cli.Cod");
            sql.AppendLine(" INNER JOIN TAB_Cidades AS cid ON cid.Cod = cli.CodCidades");
            sql.AppendLine(" INNER JOIN TAB_Produtos AS prod ON prod.Cod = it.CodProdutos");
            sql.AppendLine(" INNER JOIN TAB_ProdutosGrupos AS grupo ON grupo.Cod = prod.CodProdutosGrupos");
            // The left joins keep the item when the optional data is missing. The columns built
            // from them then take their fallback value or NULL.
            sql.AppendLine(" LEFT JOIN TAB_ClientesEnderecos AS cliEnd ON nt.CodClientesEnderecos = cliEnd.Cod");
            sql.AppendLine(" LEFT JOIN TAB_Cidades AS cidEnd ON cliEnd.CodCidades = cidEnd.Cod");
            sql.AppendLine(" LEFT JOIN TAB_Culturas AS cul ON cul.Cod = it.CodCulturas");
            // An item with several batch rows yields one row per batch, each carrying its own
            // quantity and share-scaled values. An item with no batch rows yields one row with
            // NULL batch columns.
            sql.AppendLine(" LEFT JOIN TAB_NotasItensLote AS lote ON it.cod = lote.CodNotasItens");
            sql.AppendLine(" LEFT JOIN TAB_Funcionarios AS func ON nt.CodVendedor = func.Cod");
            sql.AppendLine(" LEFT JOIN TAB_ConfiguracaoIntegracaoCFOPViews AS cfop ON cfop.CFOP = it.CFOP");
            // The OUTER APPLY computes the sale date once, so the SELECT, WHERE, GROUP BY and
            // ORDER BY all use the same value. It takes the original issue date when set, else the
            // issue date, and casts it to DATE so any time of day is dropped.
            sql.AppendLine(" OUTER APPLY (");
            sql.AppendLine("     SELECT CONVERT(DATE, ");
            sql.AppendLine("         CASE WHEN ISNULL(nt.DataEmissaoOriginal, '') = '' THEN nt.DataEmissao");
            sql.AppendLine("              ELSE nt.DataEmissaoOriginal");
            sql.AppendLine("         END) AS data_ven");
            sql.AppendLine(" ) AS oa_data_ven");
            sql.AppendLine(" WHERE ");
            // Only operations flagged IntegrarRalsarex and product groups other than classification 3
            // are exported. A null classification counts as 0 and is kept.
            sql.AppendLine("     nat.IntegrarRalsarex = 1 ");
            sql.AppendLine("     AND ISNULL(grupo.Classificacao, 0) <> 3");
            // This is where an unparsable code turns into "= NULL" and the query returns nothing.
            sql.AppendLine("    AND nt.CodEmpresas = " + CodigoSeguro(codi_rev));
            // Style 103 reads the quoted text as dd/mm/yyyy, so FormatHelper.Data must produce
            // that form for the bound to parse.
            sql.AppendLine("    AND oa_data_ven.data_ven >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            sql.AppendLine("    AND oa_data_ven.data_ven <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            // Every non-aggregated column of the SELECT must appear here. A new plain column added
            // above needs a matching entry, or SQL Server rejects the query.
            sql.AppendLine(" GROUP BY");
            sql.AppendLine("	nt.CodEmpresas,");
            sql.AppendLine("	nt.Cod,");
            sql.AppendLine("	CTE_ProdutosFornecedores.CodClientes,");
            sql.AppendLine("	nt.NumeroNota,");
            sql.AppendLine("	nt.Serie,");
            sql.AppendLine("	nt.NFeID,");
            sql.AppendLine("	nat.FinalidadeNFe,");
            sql.AppendLine("	oa_data_ven.data_ven,");
            sql.AppendLine("	nt.DataEmissao,");
            sql.AppendLine("	nt.CodNotaOrigem,");
            sql.AppendLine("	it.CodPedidos,");
            sql.AppendLine("	nt.Tipo,");
            sql.AppendLine("	nat.Descricao,");
            sql.AppendLine("	nat.Tipo,");
            sql.AppendLine("	it.CFOP,");
            sql.AppendLine("	nt.Situacao,");
            sql.AppendLine("	cli.CPF,");
            sql.AppendLine("	cli.CNPJ,");
            sql.AppendLine("	cli.Cod,");
            sql.AppendLine("	cli.TipoPessoa,");
            sql.AppendLine("	cli.InscricaoEstadual,");
            sql.AppendLine("	cli.Descricao,");
            sql.AppendLine("	cli.Endereco,");
            sql.AppendLine("	cli.EnderecoNumero,");
            sql.AppendLine("	cli.Bairro,");
            sql.AppendLine("	cli.EnderecoComplemento,");
            sql.AppendLine("	cli.CEP,");
            sql.AppendLine("	cid.CodCidadeIBGE,");
            sql.AppendLine("	cliEnd.CodCidades,");
            sql.AppendLine("	cidEnd.CodCidadeIBGE,");
            sql.AppendLine("	it.CodProdutos,");
            sql.AppendLine("	prod.Descricao,");
            sql.AppendLine("	prod.UnidadeVenda,");
            sql.AppendLine("	prod.NCM,");
            sql.AppendLine("	prod.Cod,");
            sql.AppendLine("	lote.Lote,");
            sql.AppendLine("	lote.Quantidade,");
            sql.AppendLine("	it.ValorICM,");
            sql.AppendLine("	it.ValorSubstituicaoTributaria,");
            sql.AppendLine("	it.ValorIPI,");
            sql.AppendLine("	it.ValorFCPST,");
            sql.AppendLine("	it.CodCulturas,");
            sql.AppendLine("	it.CodCulturas,");
            sql.AppendLine("	cul.Descricao,");
            sql.AppendLine("	it.QuantidadeLiquida,");
            sql.AppendLine("	nt.CodVendedor,");
            sql.AppendLine("	func.Descricao,");
            sql.AppendLine("	func.CPF,");
            sql.AppendLine("	func.DataNascimento,");
            sql.AppendLine("	cfop.DescricaoOperacao");
            // Sorting uses the text aliases. data_ven is yyyy-mm-dd and sorts by date, but
            // nume_ven sorts as text, so '100' comes before '99'.
            sql.AppendLine("    ORDER BY");
            sql.AppendLine("        data_ven,");
            sql.AppendLine("        nume_ven;");

            return sql.ToString();
        }

        #endregion

        #region Billing

        /// <summary>
        /// Returns monthly totals for one company, one row per month, year, CFOP, operation
        /// description, NCM and sign. An inner query computes four amounts per item and batch, and
        /// the outer query sums them per group. valf_ven and volf_ven are filled for invoices in
        /// situation 'N' whose client has TipoPessoa 1 and a CNPJ found in TAB_Empresas. volu_ven
        /// and volr_ven are filled for the other invoices, and in each case the other pair is 0.
        /// </summary>
        public static string Billing(string codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            var sql = new System.Text.StringBuilder();
            sql.Append(ImplantaHelper.RetornaCTEEmpresasIntegracao(TipoFornecedorAgrotoxico.Ralsarex));

            sql.AppendLine(" SELECT");
            sql.AppendLine("    codi_rev,");
            sql.AppendLine("    mes_ven,");
            sql.AppendLine("    ano_ven,");
            // The CFOP digits are converted to text twice. cfop_ven keeps only the first four
            // characters.
            sql.AppendLine("    CONVERT(VARCHAR(20), CFOP) AS oper_ven,");
            sql.AppendLine("    CONVERT(VARCHAR(4), CFOP) AS cfop_ven,");
            sql.AppendLine("    desc_opr,");
            sql.AppendLine("    ncmp_pro,");
            sql.AppendLine("    sina_opr,");
            // DECIMAL(18,4) is the same type as NUMERIC(18,4). The sums add up the per-item values
            // of the inner query.
            sql.AppendLine("    CONVERT(DECIMAL(18, 4), SUM(valf_ven)) AS valf_ven,");
            sql.AppendLine("    CONVERT(DECIMAL(18, 4), SUM(volf_ven)) AS volf_ven,");
            sql.AppendLine("    CONVERT(DECIMAL(18, 4), SUM(volu_ven)) AS volu_ven,");
            sql.AppendLine("    CONVERT(DECIMAL(18, 4), SUM(volr_ven)) AS volr_ven");
            sql.AppendLine(" FROM (");

            sql.AppendLine("SELECT");
            sql.AppendLine("    CONVERT(VARCHAR(20), nt.CodEmpresas) AS codi_rev,");
            // The month and year come from the original issue date when it is set, else from the
            // issue date. The WHERE clause below repeats the same choice.
            sql.AppendLine("    CONVERT(INTEGER, MONTH(CASE WHEN ISNULL(nt.DataEmissaoOriginal, '') = '' THEN nt.DataEmissao ELSE nt.DataEmissaoOriginal END)) AS mes_ven,");
            sql.AppendLine("    CONVERT(INTEGER, YEAR(CASE WHEN ISNULL(nt.DataEmissaoOriginal, '') = '' THEN nt.DataEmissao ELSE nt.DataEmissaoOriginal END)) AS ano_ven,");
            sql.AppendLine("    dbo.FUN_SomenteNumeros(it.CFOP) AS CFOP,");
            sql.AppendLine("    CONVERT(VARCHAR(60), CASE WHEN ISNULL(cfop.DescricaoOperacao, '') != ''");
            sql.AppendLine("         THEN cfop.DescricaoOperacao");
            // When there is no CFOP description, the nature's Agrupamento is used if non-empty,
            // else its Descricao. Different natures that share an Agrupamento therefore fall into
            // one group.
            sql.AppendLine("         ELSE CONVERT(VARCHAR(60), ISNULL(NULLIF(nat.Agrupamento, ''), nat.Descricao))");
            sql.AppendLine("    END) AS desc_opr,");
            sql.AppendLine("    CONVERT(VARCHAR(8), prod.NCM) AS ncmp_pro,");
            // Unlike Invoice, the sign here follows the invoice's own Tipo, not the nature's: 0
            // gives 'E' and anything else gives 'S'.
            sql.AppendLine("    CONVERT(VARCHAR(1), CASE WHEN nt.Tipo = 0 THEN 'E' ELSE 'S' END) AS sina_opr,");
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), ");
            // The subquery lists invoices in situation 'N' whose client has TipoPessoa 1 and a
            // CNPJ equal to some row of TAB_Empresas. The same list is rebuilt for each of the
            // four columns, once with IN and once with NOT IN per pair.
            sql.AppendLine("        CASE WHEN it.codnotas IN (");
            sql.AppendLine("            SELECT nt1.Cod FROM TAB_Notas AS nt1");
            sql.AppendLine("            INNER JOIN TAB_Clientes cli ON nt1.CodClientes = cli.Cod");
            sql.AppendLine("            WHERE cli.CNPJ IN (SELECT CNPJ FROM TAB_Empresas)");
            sql.AppendLine("            AND nt1.Situacao = 'N' AND cli.TipoPessoa = 1");
            sql.AppendLine("        ) THEN ISNULL(");
            // The value is the batch share times the item's total plus expenses, freight, ST,
            // FCPST, IPI and surcharge, minus the discount. Example: a total of 1000, IPI 50 and a
            // discount of 50 on an item of 100 units, with a batch of 25, gives 0.25 × 1000 = 250.
            // A NULL result becomes 0.
            sql.AppendLine("            oa_quantidadeLoteFator.Fator * (");
            sql.AppendLine("                ISNULL(it.ValorTotal, 0)");
            sql.AppendLine("                + ISNULL(it.ValorDespesas, 0)");
            sql.AppendLine("                + ISNULL(it.ValorFrete, 0)");
            sql.AppendLine("                + ISNULL(it.ValorSubstituicaoTributaria, 0)");
            sql.AppendLine("                + ISNULL(it.ValorFCPST, 0)");
            sql.AppendLine("                + ISNULL(it.ValorIPI, 0)");
            sql.AppendLine("                + ISNULL(it.ValorAcrescimo, 0)");
            sql.AppendLine("                - ISNULL(it.ValorDesconto, 0)");
            sql.AppendLine("            )");
            sql.AppendLine("        , 0) ELSE 0 END");
            sql.AppendLine("    ) AS valf_ven,");
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), CASE WHEN (it.codnotas IN (");
            sql.AppendLine("        SELECT nt1.Cod FROM TAB_Notas nt1");
            sql.AppendLine("        INNER JOIN TAB_Clientes cli ON nt1.CodClientes = cli.Cod");
            sql.AppendLine("        WHERE cli.CNPJ IN (SELECT CNPJ FROM TAB_Empresas)");
            sql.AppendLine("        AND nt1.Situacao = 'N' AND cli.TipoPessoa = 1");
            // The volume is the batch quantity, or the item quantity when there is no batch or its
            // quantity is 0.
            sql.AppendLine("    )) THEN oa_quantidade.Quantidade ELSE 0 END) AS volf_ven,");
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), ");
            sql.AppendLine("        CASE WHEN it.codnotas NOT IN (");
            sql.AppendLine("            SELECT nt1.Cod FROM TAB_Notas nt1");
            sql.AppendLine("            INNER JOIN TAB_Clientes cli ON nt1.CodClientes = cli.Cod");
            sql.AppendLine("            WHERE cli.CNPJ IN (SELECT CNPJ FROM TAB_Empresas)");
            sql.AppendLine("            AND nt1.Situacao = 'N' AND cli.TipoPessoa = 1");
            sql.AppendLine("        ) THEN ISNULL(");
            sql.AppendLine("            oa_quantidadeLoteFator.Fator * (");
            sql.AppendLine("                ISNULL(it.ValorTotal, 0)");
            sql.AppendLine("                + ISNULL(it.ValorDespesas, 0)");
            sql.AppendLine("                + ISNULL(it.ValorFrete, 0)");
            sql.AppendLine("                + ISNULL(it.ValorSubstituicaoTributaria, 0)");
            sql.AppendLine("                + ISNULL(it.ValorFCPST, 0)");
            sql.AppendLine("                + ISNULL(it.ValorIPI, 0)");
            sql.AppendLine("                + ISNULL(it.ValorAcrescimo, 0)");
            sql.AppendLine("                - ISNULL(it.ValorDesconto, 0)");
            sql.AppendLine("            )");
            sql.AppendLine("        , 0) ELSE 0 END");
            sql.AppendLine("    ) AS volu_ven,");
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), CASE WHEN (it.codnotas NOT IN (");
            sql.AppendLine("        SELECT nt1.Cod FROM TAB_Notas nt1");
            sql.AppendLine("        INNER JOIN TAB_Clientes cli ON nt1.CodClientes = cli.Cod");
            sql.AppendLine("        WHERE cli.CNPJ IN (SELECT CNPJ FROM TAB_Empresas)");
            sql.AppendLine("        AND nt1.Situacao = 'N' AND cli.TipoPessoa = 1");
            sql.AppendLine("    )) THEN oa_quantidade.Quantidade ELSE 0 END) AS volr_ven");
            sql.AppendLine("");
            sql.AppendLine("    FROM TAB_NotasItens AS it");
            sql.AppendLine("    INNER JOIN TAB_Notas AS nt ON nt.Cod = it.CodNotas");
            sql.AppendLine("    INNER JOIN TAB_NaturezaOperacao AS nat ON nat.Cod = nt.CodNaturezaOperacao");
            sql.AppendLine("    INNER JOIN TAB_Produtos AS prod ON prod.Cod = it.CodProdutos");
            sql.AppendLine("    INNER JOIN TAB_ProdutosGrupos AS grupo ON grupo.Cod = prod.CodProdutosGrupos");
            sql.AppendLine("    INNER JOIN CTE_EmpresasIntegracao AS empRalsarex ON empRalsarex.CodEmpresas = nt.CodEmpresas");
            sql.AppendLine("    LEFT JOIN TAB_NotasItensLote AS lote ON lote.CodNotasItens = it.Cod");
            sql.AppendLine("    LEFT JOIN TAB_ConfiguracaoIntegracaoCFOPViews AS cfop ON cfop.CFOP = it.CFOP");
            // These two APPLY blocks compute, once per row, the quantity and the batch share that
            // the four amounts above use.
            sql.AppendLine("    OUTER APPLY (");
            sql.AppendLine("        SELECT ");
            sql.AppendLine("            CASE ISNULL(lote.Quantidade,0) ");
            sql.AppendLine("                WHEN 0 THEN it.QuantidadeLiquida ");
            sql.AppendLine("                ELSE lote.Quantidade ");
            sql.AppendLine("            END AS Quantidade");
            sql.AppendLine("    ) AS oa_quantidade");
            // Fator is 1 when there is no batch or the batch quantity is 0; otherwise it is the
            // batch's fraction of the item. Batches of 30 and 70 on an item of 100 get 0.3 and
            // 0.7, so together they carry the full item value.
            sql.AppendLine("    OUTER APPLY (");
            sql.AppendLine("        SELECT ");
            sql.AppendLine("            CASE ISNULL(lote.Quantidade,0)");
            sql.AppendLine("                WHEN 0 THEN 1");
            sql.AppendLine("                ELSE lote.Quantidade / it.QuantidadeLiquida");
            sql.AppendLine("            END AS Fator");
            sql.AppendLine("    )   AS oa_quantidadeLoteFator");
            // Unlike Invoice, only invoices in situation 'N' are summed here.
            sql.AppendLine("    WHERE nt.Situacao = 'N'");
            sql.AppendLine("        AND nat.IntegrarRalsarex = 1");
            sql.AppendLine("        AND ISNULL(grupo.Classificacao, 0) <> 3");
            sql.AppendLine("       AND nt.CodEmpresas = " + CodigoSeguro(codi_rev));
            // The issue date is compared without a cast to DATE. If the column holds a time of
            // day, a sale after midnight on the final day is greater than the bound and falls
            // outside the range.
            sql.AppendLine("		AND CASE WHEN ISNULL(nt.DataEmissaoOriginal, '') = '' THEN nt.DataEmissao ELSE nt.DataEmissaoOriginal END >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            sql.AppendLine("		AND CASE WHEN ISNULL(nt.DataEmissaoOriginal, '') = '' THEN nt.DataEmissao ELSE nt.DataEmissaoOriginal END <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            // The inner query gets the alias query so the outer SELECT can group by its column
            // aliases.
            sql.AppendLine(" ) AS query");
            sql.AppendLine("GROUP BY");
            sql.AppendLine("    codi_rev,");
            sql.AppendLine("    mes_ven,");
            sql.AppendLine("    ano_ven,");
            sql.AppendLine("    CFOP,");
            sql.AppendLine("    desc_opr,");
            sql.AppendLine("    ncmp_pro,");
            sql.AppendLine("    sina_opr");
            // Rows sort by month before year, so a range that crosses a year end lists month 1 of
            // the later year before month 12 of the earlier one.
            sql.AppendLine("ORDER BY");
            sql.AppendLine("    mes_ven,");
            sql.AppendLine("    ano_ven;");

            return sql.ToString();
        }

        #endregion

        #region Estoque

        /// <summary>
        /// Returns one row per day of the range, supplier product and batch for one company, with
        /// the closing Kardex balance and average cost for stock type 1 on each day. The inner
        /// SELECT DISTINCT builds the rows from the CTEs and Kardex. The outer query then sums the
        /// balances of rows that agree on every other column.
        /// </summary>
        public static string Stock(string codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            var sql = new System.Text.StringBuilder();
            // The company code is passed to the helper as received, not through CodigoSeguro. The
            // query below refers to CTE_Datas, CTE_ProdutosFornecedores and CTE_Disponivel, and
            // this appended text is the only CTE text in the statement.
            sql.Append(ImplantaHelper.RetornaCTEStock(codi_rev, TipoFornecedorAgrotoxico.Ralsarex));

            sql.AppendLine(" SELECT");
            sql.AppendLine("    codi_rev,");
            sql.AppendLine("    codi_fab,");
            sql.AppendLine("    codi_pro,");
            sql.AppendLine("    desc_pro,");
            sql.AppendLine("    ncmp_pro,");
            sql.AppendLine("    unid_pro,");
            sql.AppendLine("    barr_pro,");
            sql.AppendLine("    cind_pro,");
            sql.AppendLine("    date_pro,");
            sql.AppendLine("    lote_pro,");
            sql.AppendLine("    trat_pro,");
            sql.AppendLine("    dven_pro,");
            sql.AppendLine("    SUM(qtde_pro) AS qtde_pro,");
            sql.AppendLine("    qtdi_pro,");
            sql.AppendLine("    qttr_pro,");
            sql.AppendLine("    qtbl_pro,");
            sql.AppendLine("    cmed_pro");
            sql.AppendLine("FROM (");
            // Kardex rows are joined only to find which batches exist, so several entries for the
            // same batch and day give identical rows, and DISTINCT keeps one of them.
            sql.AppendLine("    SELECT DISTINCT");
            sql.AppendLine("        CONVERT(VARCHAR(20), kar.CodEmpresas) AS codi_rev,");
            sql.AppendLine("        CONVERT(VARCHAR(20), prod.CodClientes) AS codi_fab,");
            sql.AppendLine("        CONVERT(VARCHAR(20), prod.CodProdutos) AS codi_pro,");
            sql.AppendLine("        CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro,");
            sql.AppendLine("        CONVERT(VARCHAR(8), prod.NCM) AS ncmp_pro,");
            sql.AppendLine("        CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro,");
            sql.AppendLine("        CONVERT(VARCHAR(14), (");
            sql.AppendLine("            SELECT TOP 1 bar.CodigoBarra");
            sql.AppendLine("            FROM TAB_ProdutosCodigoBarra bar");
            sql.AppendLine("            WHERE bar.CodProdutos = prod.CodProdutos");
            sql.AppendLine("        )) AS barr_pro,");
            sql.AppendLine("        CONVERT(VARCHAR(60), NULL) AS cind_pro,");
            // This is the day each row describes, as yyyy-mm-dd.
            sql.AppendLine("        CONVERT(VARCHAR(10), CTE_Datas.dataAtual, 23) AS date_pro,");
            // An empty batch code becomes NULL here. After the outer GROUP BY, the balances of the
            // empty-string batch and the NULL batch can therefore be added into one row.
            sql.AppendLine("        CONVERT(VARCHAR(20), NULLIF(kar.Lote,'')) AS lote_pro,");
            sql.AppendLine("        CONVERT(VARCHAR(60), NULL) AS trat_pro,");
            // This is the batch's expiry date from TAB_ProdutosLotesDetalhes, NULL when no detail
            // row matches.
            sql.AppendLine("        CONVERT(VARCHAR(10), lote.Validade, 23) AS dven_pro,");
            sql.AppendLine("        CONVERT(NUMERIC(18, 3), ISNULL((");
            // This is the balance at the end of the day: the last Kardex entry dated on or before
            // it for the same product, batch, company and stock type. Ordering by Cod first means
            // the most recently inserted entry wins, even over one with a later date. With no
            // entry yet the balance is 0; a null batch reads the null batch's entries.
            sql.AppendLine("            SELECT TOP 1 k.EstoqueAtual");
            sql.AppendLine("            FROM TAB_Kardex k");
            sql.AppendLine("            WHERE k.CodProdutos = kar.CodProdutos");
            sql.AppendLine("              AND (k.Lote = kar.Lote OR (k.Lote IS NULL AND kar.Lote IS NULL))");
            sql.AppendLine("              AND k.CodEmpresas = kar.CodEmpresas");
            sql.AppendLine("              AND k.TipoEstoque = kar.TipoEstoque");
            sql.AppendLine("              AND k.Data <= CTE_Datas.dataAtual");
            sql.AppendLine("            ORDER BY k.Cod DESC, k.Data DESC");
            sql.AppendLine("        ), 0)) AS qtde_pro,");
            // The available quantity comes from CTE_Disponivel per product and company, so it does
            // not vary with the day of the row.
            sql.AppendLine("        CONVERT(NUMERIC(18, 3), (disp.Disponivel)) AS qtdi_pro,");
            // Stock in transit and blocked stock are always exported as 0.
            sql.AppendLine("        CONVERT(NUMERIC(18, 3), 0) AS qttr_pro,");
            sql.AppendLine("        CONVERT(NUMERIC(18, 3), 0) AS qtbl_pro,");
            // The average cost uses the same lookup as the balance above and is 0 when no entry
            // exists up to that day.
            sql.AppendLine("        CONVERT(NUMERIC(18, 4), ISNULL((");
            sql.AppendLine("            SELECT TOP 1 k.CustoMedio");
            sql.AppendLine("            FROM TAB_Kardex AS k");
            sql.AppendLine("            WHERE k.CodProdutos = kar.CodProdutos");
            sql.AppendLine("              AND (k.Lote = kar.Lote OR (k.Lote IS NULL AND kar.Lote IS NULL))");
            sql.AppendLine("              AND k.CodEmpresas = kar.CodEmpresas");
            sql.AppendLine("              AND k.TipoEstoque = kar.TipoEstoque");
            sql.AppendLine("              AND k.Data <= CTE_Datas.dataAtual");
            sql.AppendLine("            ORDER BY k.Cod DESC, k.Data DESC");
            sql.AppendLine("        ), 0)) AS cmed_pro");
            // Every date of CTE_Datas is crossed with every supplier product and then joined to
            // all Kardex rows of that product and company, regardless of date. A product with any
            // Kardex row gets a row for each day, with a balance of 0 before its first entry. A
            // product with no Kardex row for the company, or no CTE_Disponivel row, is left out.
            sql.AppendLine("   FROM CTE_Datas");
            sql.AppendLine("    CROSS JOIN CTE_ProdutosFornecedores AS prod ");
            sql.AppendLine("    INNER JOIN TAB_Kardex AS kar ON kar.CodProdutos = prod.CodProdutos AND kar.CodEmpresas = prod.CodEmpresas ");
            sql.AppendLine("    INNER JOIN CTE_Disponivel AS disp ON disp.CodProdutos = prod.CodProdutos AND disp.CodEmpresas = prod.CodEmpresas");
            sql.AppendLine("    INNER JOIN TAB_ProdutosGrupos AS grupo ON grupo.Cod = prod.CodProdutosGrupos");
            // The detail row must match the product and batch. It must also match the company,
            // unless the detail row's company is NULL or 0, in which case it applies to any
            // company. A NULL batch never equals anything, so it gets no expiry date.
            sql.AppendLine("    LEFT JOIN TAB_ProdutosLotesDetalhes AS lote ON prod.CodProdutos = lote.CodProdutos");
            sql.AppendLine("        AND kar.Lote = lote.Lote");
            sql.AppendLine("        AND kar.CodEmpresas = CASE ISNULL(lote.CodEmpresas,0)");
            sql.AppendLine("                                  WHEN 0 THEN kar.CodEmpresas");
            sql.AppendLine("                                  ELSE lote.CodEmpresas END");
            // Only Kardex rows of stock type 1 select batches, and the balance lookups inherit
            // that type through kar.TipoEstoque.
            sql.AppendLine("    WHERE kar.TipoEstoque = 1");
            sql.AppendLine("        AND ISNULL(grupo.Classificacao, 0) <> 3");
            // Only the dates of CTE_Datas between the two bounds are kept, with the bounds read as
            // dd/mm/yyyy through style 103.
            sql.AppendLine("       AND CTE_Datas.DataAtual >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            sql.AppendLine("       AND CTE_Datas.DataAtual <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            // The company filter applies to the product CTE's company, which the Kardex and
            // availability joins then follow.
            sql.AppendLine("       AND prod.CodEmpresas = " + CodigoSeguro(codi_rev));
            sql.AppendLine(" ) AS query");
            // Every output column except qtde_pro is grouped, so only the balances of rows equal
            // in all other columns are added together.
            sql.AppendLine("GROUP BY");
            sql.AppendLine("    codi_rev,");
            sql.AppendLine("    codi_fab,");
            sql.AppendLine("    codi_pro,");
            sql.AppendLine("    desc_pro,");
            sql.AppendLine("    ncmp_pro,");
            sql.AppendLine("    unid_pro,");
            sql.AppendLine("    barr_pro,");
            sql.AppendLine("    cind_pro,");
            sql.AppendLine("    date_pro,");
            sql.AppendLine("    lote_pro,");
            sql.AppendLine("    trat_pro,");
            sql.AppendLine("    dven_pro,");
            sql.AppendLine("    qtdi_pro,");
            sql.AppendLine("    qttr_pro,");
            sql.AppendLine("    qtbl_pro,");
            sql.AppendLine("    cmed_pro");
            // date_pro is yyyy-mm-dd text, so sorting by it is chronological. codi_pro is text, so
            // product codes sort as strings.
            sql.AppendLine("ORDER BY");
            sql.AppendLine("    date_pro,");
            sql.AppendLine("    codi_pro");
            // MAXRECURSION 0 removes SQL Server's default limit of 100 recursion levels for any
            // recursive CTE in this statement.
            sql.AppendLine("OPTION (MAXRECURSION 0);");
            return sql.ToString();
        }
        #endregion

        #region Pedido

        /// <summary>
        /// Returns one row per order item and batch for one company, covering orders dated in the
        /// range whose operation nature is flagged IntegrarRalsarex. Orders in any situation are
        /// exported; stat_ped is 'A' only for situation 'N' and 'C' for everything else.
        /// </summary>
        public static string SalesOrder(string codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {
            var sql = new System.Text.StringBuilder();
            sql.Append(ImplantaHelper.RetornaCTEEmpresasIntegracao(TipoFornecedorAgrotoxico.Ralsarex));
            sql.AppendLine("," + ImplantaHelper.RetornaCTEProdutosFornecedores(TipoFornecedorAgrotoxico.Ralsarex));

            sql.AppendLine("SELECT");
            // VARCHAR(MAX) leaves the order code untruncated, unlike the other codes, which are
            // cut to 20 characters.
            sql.AppendLine("    CONVERT(VARCHAR(MAX), it.CodPedidos) AS codi_ped,");
            sql.AppendLine("    CONVERT(VARCHAR(20), ped.CodEmpresas) AS codi_rev,");
            sql.AppendLine("    CONVERT(VARCHAR(20), CTE_ProdutosFornecedores.CodClientes) AS codi_fab,");
            sql.AppendLine("    CONVERT(VARCHAR(20), ped.Numero) AS nume_ped,");
            // The series and due date have no source and are always NULL.
            sql.AppendLine("    CONVERT(VARCHAR(20), NULL) AS seri_ped,");
            sql.AppendLine("    CONVERT(VARCHAR(10), dt.data_ped, 23) AS data_ped,");
            sql.AppendLine("    CONVERT(VARCHAR(10), NULL, 23) AS datv_ped,");
            sql.AppendLine("    CONVERT(VARCHAR(10), ped.DataPrevisaoFaturamento, 23) AS datp_ped,");
            sql.AppendLine("    CONVERT(VARCHAR(1), CASE ped.Situacao");
            sql.AppendLine("        WHEN 'N' THEN 'A'");
            sql.AppendLine("        ELSE 'C'");
            sql.AppendLine("    END) AS stat_ped,");
            sql.AppendLine("    CONVERT(VARCHAR(20), cli.Cod) AS codi_cli,");
            // Only TipoPessoa 0 and 1 are handled. With no ELSE, any other value, NULL included,
            // yields NULL.
            sql.AppendLine("    CONVERT(VARCHAR(14), CASE cli.TipoPessoa");
            sql.AppendLine("        WHEN 0 THEN cli.CPF");
            sql.AppendLine("        WHEN 1 THEN cli.CNPJ");
            sql.AppendLine("    END) AS cnpj_cli,");
            // The registration chosen on the order takes precedence. Without one, the client's
            // InscricaoEstadual is used as is, with no 'ISENTO' fallback.
            sql.AppendLine("    CONVERT(VARCHAR(20), CASE ISNULL(ped.CodClientesInscricoes, 0)");
            sql.AppendLine("        WHEN 0 THEN cli.InscricaoEstadual");
            sql.AppendLine("        ELSE cliIns.Inscricao");
            sql.AppendLine("    END) AS insc_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(65), cli.Descricao) AS nome_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(60), cli.Endereco) AS enco_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(10), cli.EnderecoNumero) AS nume_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(40), cli.Bairro) AS bair_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(60), NULLIF(cli.EnderecoComplemento, '')) AS comp_cli,");
            sql.AppendLine("    CONVERT(VARCHAR(9), dbo.FUN_SomenteNumeros(cli.CEP)) AS cepc_cli,");
            sql.AppendLine("    CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_cli,");
            sql.AppendLine("    CONVERT(CHAR(7), CASE");
            sql.AppendLine("        WHEN ISNULL(cliEnd.CodCidades, 0) > 0 THEN cidEnd.CodCidadeIBGE");
            sql.AppendLine("        ELSE cid.CodCidadeIBGE");
            sql.AppendLine("    END) AS muni_ped,");
            sql.AppendLine("    CONVERT(VARCHAR(20), it.CodProdutos) AS codi_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(8), prod.NCM) AS ncmp_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(14), (");
            sql.AppendLine("        SELECT TOP 1 bar.CodigoBarra");
            sql.AppendLine("        FROM TAB_ProdutosCodigoBarra bar");
            sql.AppendLine("        WHERE bar.CodProdutos = prod.Cod");
            sql.AppendLine("    )) AS barr_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(60), NULL) AS cind_pro,");
            sql.AppendLine("    CONVERT(VARCHAR(20), NULLIF(lote.Lote, '')) AS lote_ivn,");
            // ICMS is scaled by the batch share as in Invoice. For example, ICMS of 60 on 90 units
            // with a batch of 30 gives 20.
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), (");
            sql.AppendLine("        ISNULL(it.ValorICMS, 0)");
            sql.AppendLine("        ) * CASE ISNULL(lote.Quantidade,0)");
            sql.AppendLine("              WHEN 0 THEN 1");
            sql.AppendLine("              ELSE lote.Quantidade / it.Quantidade");
            sql.AppendLine("          END");
            sql.AppendLine("    ) AS trib_ivn,");
            sql.AppendLine("    CONVERT(VARCHAR(20), NULLIF(it.CodCulturas, 0)) AS codi_cul,");
            sql.AppendLine("    CONVERT(VARCHAR(60), cul.Descricao) AS desc_cul,");
            // The gross value uses the order item's ValorUnidade times the batch quantity, else
            // the item quantity, else 1.
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), SUM(ISNULL(it.ValorUnidade, 0) * CASE ISNULL(lote.Quantidade,0)");
            sql.AppendLine("        WHEN 0 THEN ISNULL(it.Quantidade, 1)");
            sql.AppendLine("        ELSE lote.Quantidade");
            sql.AppendLine("    END)) AS pbru_ivn,");
            // The net value is the batch share times the sum of ST, FCP ST, IPI, unit freight and
            // the item's ValorTotal. Example: a total of 900, IPI 90 and ST 10 on 90 units with a
            // batch of 30 gives 1000 / 3 = 333.3333. ValorTotal is not wrapped in ISNULL, so a
            // NULL total makes that row's term NULL, and SUM leaves it out.
            sql.AppendLine("    CONVERT(NUMERIC(18, 4), ");
            sql.AppendLine("        SUM(");
            sql.AppendLine("            CASE ");
            sql.AppendLine("                WHEN ISNULL(lote.Quantidade, 0) > 0 ");
            sql.AppendLine("                THEN lote.Quantidade / it.Quantidade");
            sql.AppendLine("                ELSE 1");
            sql.AppendLine("            END * (");
            sql.AppendLine("                ISNULL(it.ValorICMSST, 0)");
            sql.AppendLine("                + ISNULL(it.ValorICMSFCPST, 0)");
            sql.AppendLine("                + ISNULL(it.ValorIPI, 0)");
            sql.AppendLine("                + ISNULL(it.ValorFreteUnitario, 0)");
            sql.AppendLine("                + it.ValorTotal");
            sql.AppendLine("            )");
            sql.AppendLine("        )");
            sql.AppendLine("    ) AS pliq_ped,");
            sql.AppendLine("    CONVERT(NUMERIC(18, 3), CASE ISNULL(lote.Quantidade,0)");
            sql.AppendLine("        WHEN 0 THEN ISNULL(it.Quantidade, 1)");
            sql.AppendLine("        ELSE lote.Quantidade");
            sql.AppendLine("    END) AS qtde_ped,");
            sql.AppendLine("    CONVERT(VARCHAR(20), ped.CodFuncionarios) AS codi_ved,");
            sql.AppendLine("    CONVERT(VARCHAR(60), func.Descricao) AS nome_ved,");
            sql.AppendLine("    CONVERT(VARCHAR(14), func.CPF) AS cpfc_ved");
            // The inner joins drop items whose product is not a supplier product, and items that
            // lack an order, client, client city, product, group or operation nature. They also
            // drop orders of companies outside CTE_EmpresasIntegracao.
            sql.AppendLine("FROM TAB_PedidosItens AS it");
            sql.AppendLine("INNER JOIN CTE_ProdutosFornecedores ON CTE_ProdutosFornecedores.CodProdutos = it.CodProdutos");
            sql.AppendLine("INNER JOIN TAB_Pedidos AS ped ON ped.Cod = it.CodPedidos");
            sql.AppendLine("INNER JOIN TAB_Clientes AS cli ON ped.CodClientes = cli.Cod");
            sql.AppendLine("INNER JOIN TAB_Cidades AS cid ON cid.Cod = cli.CodCidades");
            sql.AppendLine("INNER JOIN TAB_Produtos AS prod ON it.CodProdutos = prod.Cod");
            sql.AppendLine("INNER JOIN TAB_ProdutosGrupos AS grupo ON grupo.Cod = prod.CodProdutosGrupos");
            sql.AppendLine("INNER JOIN TAB_NaturezaOperacao AS nat ON ped.CodNaturezaOperacao = nat.Cod");
            sql.AppendLine("INNER JOIN CTE_EmpresasIntegracao AS empRalsarex ON empRalsarex.CodEmpresas = ped.CodEmpresas ");
            // The registration, delivery address, culture, batch and seller joins are left joins,
            // so an order item is kept when any of them is absent.
            sql.AppendLine("LEFT JOIN TAB_ClientesInscricoes AS cliIns ON cliIns.Cod = ped.CodClientesInscricoes");
            sql.AppendLine("LEFT JOIN TAB_ClientesEnderecos AS cliEnd ON ped.CodClientesEnderecos = cliEnd.Cod");
            sql.AppendLine("LEFT JOIN TAB_Cidades AS cidEnd ON cliEnd.CodCidades = cidEnd.Cod");
            sql.AppendLine("LEFT JOIN TAB_Culturas AS cul ON cul.Cod = it.CodCulturas");
            // An item with several batch rows gives one row per batch, with its own quantity and
            // share-scaled values.
            sql.AppendLine("LEFT JOIN TAB_PedidosItensLote AS lote ON lote.CodPedidosItens = it.Cod");
            sql.AppendLine("LEFT JOIN TAB_Funcionarios AS func ON func.Cod = ped.CodFuncionarios");
            sql.AppendLine("OUTER APPLY(");
            // The order date is DataCriacao, or Data when that is NULL, cast to DATE so the range
            // check ignores the time. Style 126 applies only if the source is text, which it then
            // reads as ISO 8601.
            sql.AppendLine("    SELECT CONVERT(DATE, ISNULL(ped.DataCriacao, ped.Data), 126) AS data_ped");
            sql.AppendLine(") AS dt");
            sql.AppendLine("WHERE");
            // The same nature flag and group classification filter as in Invoice apply here.
            sql.AppendLine("    nat.IntegrarRalsarex = 1");
            sql.AppendLine("    AND ISNULL(grupo.Classificacao, 0) <> 3");
            sql.AppendLine("    AND ped.CodEmpresas = " + CodigoSeguro(codi_rev));
            // The bounds are read with style 103 and compared as DATE, so both ends of the range
            // are inclusive.
            sql.AppendLine("    AND dt.data_ped >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            sql.AppendLine("    AND dt.data_ped <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            // Every plain SELECT column must be listed here, because pbru_ivn and pliq_ped are
            // SUMs.
            sql.AppendLine("GROUP BY");
            sql.AppendLine("    ped.CodEmpresas,");
            sql.AppendLine("    ped.Numero,");
            sql.AppendLine("    CTE_ProdutosFornecedores.CodClientes,");
            sql.AppendLine("    dt.data_ped,");
            sql.AppendLine("    ped.DataPrevisaoFaturamento,");
            sql.AppendLine("    ped.Situacao,");
            sql.AppendLine("    ped.CodClientesInscricoes,");
            sql.AppendLine("    cliIns.Inscricao,");
            sql.AppendLine("    it.CodPedidos,");
            sql.AppendLine("    cli.CPF,");
            sql.AppendLine("    cli.CNPJ,");
            sql.AppendLine("    cli.Cod,");
            sql.AppendLine("    cli.TipoPessoa,");
            sql.AppendLine("    cli.InscricaoEstadual,");
            sql.AppendLine("    cli.Descricao,");
            sql.AppendLine("    cli.Endereco,");
            sql.AppendLine("    cli.EnderecoNumero,");
            sql.AppendLine("    cli.Bairro,");
            sql.AppendLine("    cli.EnderecoComplemento,");
            sql.AppendLine("    cli.CEP,");
            sql.AppendLine("    cid.CodCidadeIBGE,");
            sql.AppendLine("    cliEnd.CodCidades,");
            sql.AppendLine("    cidEnd.CodCidadeIBGE,");
            sql.AppendLine("    it.CodProdutos,");
            sql.AppendLine("    prod.Descricao,");
            sql.AppendLine("    prod.UnidadeVenda,");
            sql.AppendLine("    prod.NCM,");
            sql.AppendLine("    prod.Cod,");
            sql.AppendLine("    lote.Lote,");
            sql.AppendLine("    lote.Quantidade,");
            sql.AppendLine("    it.CodCulturas,");
            sql.AppendLine("    cul.Descricao,");
            sql.AppendLine("    it.ValorICMS,");
            sql.AppendLine("    it.ValorICMSST,");
            sql.AppendLine("    it.ValorICMSFCPST,");
            sql.AppendLine("    it.ValorIPI,");
            sql.AppendLine("    it.ValorFreteUnitario,");
            sql.AppendLine("    it.Quantidade,");
            sql.AppendLine("    ped.CodFuncionarios,");
            sql.AppendLine("    func.Descricao,");
            sql.AppendLine("    func.CPF");
            // data_ped is yyyy-mm-dd text and sorts by date, while nume_ped sorts as text.
            sql.AppendLine("ORDER BY");
            sql.AppendLine("    data_ped,");
            sql.AppendLine("    nume_ped;");
            return sql.ToString();
        }

        #endregion
    }
}
