/*
 * Builds T-SQL text for the SumitomoChemicalPastagem export: one distributor row, invoice item
 * rows and daily stock rows, each returned as a string for a caller to run. Distributor, Invoice
 * and Stock all pass the reseller code through CodigoNumerico, so only the digits of a parsed
 * integer reach the SQL text. Invoice and Stock begin with a WITH clause built by ImplantaHelper
 * and then refer to CTEs by name, so that text must define them. Both insert their date bounds as
 * text read with style 103, which SQL Server parses as dd/mm/yyyy.
 */
using System;
using System.Globalization;
using System.Text;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Integracoes.Implanta {
    /// <summary>
    /// Regras relacionadas a exportação dos arquivos de integração Sumitomo Chemical (Pastagem)
    /// </summary>
    public static class SumitomoChemicalPastagem {

        /// <summary>
        /// Retorna sql de query de distributor
        /// </summary>
        /// <param name="codi_rev">Código da revenda</param>
        public static String Distributor(String codi_rev) {
            // Returns the company whose Cod equals the parsed code. The INNER JOIN on TAB_Cidades
            // drops a company without a matching city, comp_rev is always NULL, and the phone goes
            // through dbo.FUN_SomenteNumeros before being cut to 15 characters.
            StringBuilder str = new StringBuilder();
            str.Append(" SELECT ");
            str.AppendLine(" CONVERT(VARCHAR(20), emp.Cod) AS codi_rev, ");
            str.AppendLine(" CONVERT(VARCHAR(60), emp.RazaoSocial) AS raza_rev, ");
            str.AppendLine(" CONVERT(VARCHAR(60), ISNULL(emp.Descricao, '')) AS fant_rev, ");
            str.AppendLine(" CONVERT(VARCHAR(14), emp.CNPJ) AS cnpj_rev, ");
            str.AppendLine(" CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_rev, ");
            str.AppendLine(" CONVERT(VARCHAR(15), dbo.FUN_SomenteNumeros(emp.Telefone)) AS fone_rev, ");
            str.AppendLine(" CONVERT(VARCHAR(70), emp.Email) AS mail_rev, ");
            str.AppendLine(" CONVERT(VARCHAR(60), emp.Endereco) AS ende_rev, ");
            str.AppendLine(" CONVERT(VARCHAR(60), NULL) AS comp_rev, ");
            str.AppendLine(" CONVERT(VARCHAR(60), emp.EnderecoNr) AS nume_rev, ");
            str.AppendLine(" CONVERT(VARCHAR(60), emp.Bairro) AS bair_rev ");
            str.AppendLine(" FROM TAB_Empresas AS emp ");
            str.AppendLine(" INNER JOIN TAB_Cidades AS cid ON emp.CodCidades = cid.Cod ");
            str.AppendLine(" WHERE emp.Cod = " + CodigoNumerico(codi_rev) + "; ");

            return str.ToString();
        }

        /// <summary>
        /// Retorna sql de query de Invoice
        /// </summary>
        /// <param name="codi_rev">Código da revenda</param>
        /// <param name="dataInicial">Data inicial para filtro das informações.</param>
        /// <param name="dataFinal">Data final para filtro das informações</param>
        public static String Invoice(String codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null) {
            // Produces one row per invoice item, or one row per item and lot when the item has
            // lots, for the given company and date range. Columns are cast to fixed VARCHAR, CHAR
            // or DECIMAL widths.
            StringBuilder str = new StringBuilder();
            // The WITH text must define CTE_ProdutosFornecedores, joined below. That join keeps
            // only the products it lists for this supplier type and supplies codi_fab.
            str.Append(" WITH " + ImplantaHelper.RetornaCTEProdutosFornecedores(ModelERP.TipoFornecedorAgrotoxico.SumitomoChemicalPastagem));
            str.Append(" SELECT ");
            str.AppendLine(" CONVERT(VARCHAR(max), CONVERT(VARCHAR, nt.Cod)) AS codi_ven, ");
            str.AppendLine(" CONVERT(VARCHAR(20), nt.CodEmpresas) AS codi_rev, ");
            str.AppendLine(" CONVERT(VARCHAR(20), prof.CodClientes) AS codi_fab, ");
            str.AppendLine(" CONVERT(VARCHAR(20), nt.NumeroNota) AS nume_ven, ");
            str.AppendLine(" CONVERT(VARCHAR(20), nt.Serie) AS seri_ven, ");
            str.AppendLine(" CONVERT(VARCHAR(1), nat.FinalidadeNFe) AS fina_ven, ");
            // data_ven comes from the OUTER APPLY below, and style 23 writes it as year-month-day.
            str.AppendLine(" CONVERT(VARCHAR(10), oa_data_ven.data_ven, 23) AS data_ven, ");
            str.AppendLine(" CONVERT(VARCHAR(2), nt.modelo) AS modl_ven, ");
            // emit_ven is '1' when the note has no NF-e send protocol (NULL or empty) and '0' once
            // one is recorded.
            str.AppendLine(" CASE ISNULL(nt.NFeProtocoloEnvio, '') ");
            str.AppendLine("     WHEN '' THEN '1' ");
            str.AppendLine("     ELSE '0' ");
            str.AppendLine(" END AS emit_ven, ");
            str.AppendLine(" CONVERT(VARCHAR(max), NULL) AS obsv_ven, ");
            // FinalidadeNFe 1 has no origin. Any other value, including NULL read as 0, looks up
            // the note in CodNotaOrigem and joins its number and series with a dot, so number 123
            // and series 1 give '123.1'. When no note matches, the result is NULL.
            str.AppendLine(" CASE ISNULL(nat.FinalidadeNFe, 0) ");
            str.AppendLine("     WHEN 1 THEN NULL ");
            str.AppendLine("     ELSE ( ");
            str.AppendLine("         SELECT  ");
            str.AppendLine("             CONVERT(VARCHAR(max), ISNULL(NumeroNota, '')) + '.' + ISNULL(Serie, '') ");
            str.AppendLine("         FROM TAB_Notas ");
            str.AppendLine("         WHERE Cod = nt.CodNotaOrigem ");
            str.AppendLine("     ) ");
            str.AppendLine(" END AS orig_ven, ");
            // The buyer document is the CPF when one is filled and the CNPJ otherwise, cut to 14
            // characters.
            str.AppendLine("    CONVERT(VARCHAR(14), CASE ISNULL(cli.CPF, '') WHEN ''");
            str.AppendLine("                         THEN CONVERT(VARCHAR(14), cli.CNPJ)");
            str.AppendLine("                         ELSE CONVERT(VARCHAR(14), cli.CPF)");
            str.AppendLine("                         END) AS dest_ven,");
            // Dots are stripped from the CFOP, so '5.102' becomes '5102'. oper_ven allows 20
            // characters and cfop_ven allows 4.
            str.AppendLine(" CONVERT(VARCHAR(20), REPLACE(it.cfop, '.', '')) AS oper_ven, ");
            str.AppendLine(" CASE");
            // Description precedence: the CFOP configuration text first, then a non-empty
            // Agrupamento, then the nature's Descricao.
            str.AppendLine("     WHEN ISNULL(cfCfop.DescricaoOperacao, '') != ''");
            str.AppendLine("     THEN cfCfop.DescricaoOperacao");
            str.AppendLine("     ELSE CONVERT(VARCHAR(60), ISNULL(NULLIF(nat.Agrupamento, ''), nat.Descricao))");
            str.AppendLine(" END AS desc_opr,");
            // Tipo 0 maps to 'E'. Every other value, including NULL, falls to the ELSE and maps to
            // 'S'.
            str.AppendLine(" CASE nat.Tipo ");
            str.AppendLine("     WHEN 0 THEN 'E' ");
            str.AppendLine("     ELSE 'S' ");
            str.AppendLine(" END AS sina_opr, ");
            str.AppendLine(" CONVERT(VARCHAR(4), REPLACE(it.cfop, '.', '')) AS cfop_ven, ");
            // Situacao 'N' becomes 'A'. Any other status, or NULL, becomes 'C'.
            str.AppendLine(" CASE nt.Situacao ");
            str.AppendLine("     WHEN 'N' THEN 'A' ");
            str.AppendLine("     ELSE 'C' ");
            str.AppendLine(" END AS stat_ven, ");
            // A note without an NF-e key carries the literal registroSemId in place of the
            // 44-character key.
            str.AppendLine(" CONVERT(VARCHAR(44), CASE WHEN ISNULL(nt.NFeID, '') <> '' THEN nt.NFeID ELSE 'registroSemId' END) AS chav_ven, ");
            // Property municipality is the IBGE code of the city on the note's client inscription.
            // It falls back to the client's own city when there is no inscription or its code is
            // empty.
            str.AppendLine(" ISNULL(NULLIF(CONVERT(CHAR(7), cidIns.CodCidadeIBGE), ''), cid.CodCidadeIBGE) AS muni_prp,");
            str.AppendLine(" CONVERT(VARCHAR(20), it.CodProdutos) AS codi_pro, ");
            str.AppendLine(" CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro, ");
            str.AppendLine(" CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro, ");
            str.AppendLine(" CONVERT(VARCHAR(20), NULL) AS cind_pro, ");
            str.AppendLine(" CONVERT(VARCHAR(8), prod.NCM) AS ncm_pro, ");
            // Takes a single barcode of the product through TOP 1, or NULL when the product has
            // none.
            str.AppendLine(" CONVERT(VARCHAR(14), (SELECT TOP 1 br.CodigoBarra ");
            str.AppendLine("                       FROM TAB_ProdutosCodigoBarra br ");
            str.AppendLine("                       WHERE br.CodProdutos = it.CodProdutos)) AS barr_pro, ");
            str.AppendLine(" CONVERT(DECIMAL(18,4), it.ValorTotal) AS pbru_ivn, ");
            str.AppendLine(" CONVERT(DECIMAL(18,4), it.ValorLiquido) AS pliq_ivn, ");
            str.AppendLine(" CONVERT(numeric(18,3), it.QuantidadeLiquida) AS qtde_ivn, ");
            str.AppendLine(" CONVERT(VARCHAR(15), it.CodCulturas) AS codi_cul, ");
            str.AppendLine(" CONVERT(VARCHAR(60), it.Cultura) AS desc_cul, ");
            // A seller code of zero becomes NULL, and an empty seller name or CPF also becomes
            // NULL.
            str.AppendLine(" CONVERT(VARCHAR(20), NULLIF(nt.CodVendedor, 0)) AS codi_ved, ");
            str.AppendLine(" CONVERT(VARCHAR(60), NULLIF(fun.Descricao, '')) AS nome_ved, ");
            str.AppendLine(" CONVERT(VARCHAR(14), NULLIF(fun.CPF, '')) AS cpfc_ved, ");
            // Client municipality prefers the city of the note's delivery address and uses the
            // client's registered city when that address or its IBGE code is absent.
            str.AppendLine(" CONVERT(CHAR(7), (CASE WHEN cidEnd.CodCidadeIBGE IS NOT NULL THEN cidEnd.CodCidadeIBGE");
            str.AppendLine("                        ELSE cid.CodCidadeIBGE END)) AS muni_cli ");
            str.AppendLine(" FROM TAB_Notas nt ");
            // The derived table has one row per item and lot name. Through the LEFT JOIN to lots,
            // an item without lots keeps a single row with a NULL lot. Grouping by it.Cod keeps
            // two items of the same product apart.
            str.AppendLine(" INNER JOIN ( ");
            str.AppendLine("     SELECT  ");
            str.AppendLine("         it.CodNotas, ");
            str.AppendLine("         it.CodProdutos, ");
            str.AppendLine("         it.CodCulturas, ");
            str.AppendLine("         cult.Descricao AS Cultura, ");
            str.AppendLine("         ISNULL(it.CodPedidos, 0) AS CodPedidos, ");
            str.AppendLine("         it.CFOP, ");
            str.AppendLine("         it.ValorICM AS ValorICM_Item, ");
            str.AppendLine("         SUM( ");
            str.AppendLine("             CASE  ");
            // ICMS is split across lots in proportion to quantity. An item ICMS of 30 over a
            // quantity of 10 gives a lot of 4 an ICMS of 12. Without lots, the whole 30 stays on
            // the row.
            str.AppendLine("                 WHEN itl.Quantidade IS NULL THEN it.ValorICM ");
            str.AppendLine("                 ELSE it.ValorICM * (itl.Quantidade / it.QuantidadeLiquida) ");
            str.AppendLine("             END ");
            str.AppendLine("         ) AS ValorICM, ");
            str.AppendLine("         ISNULL(itl.Lote, '') AS Lote, ");
            str.AppendLine("         SUM( ");
            str.AppendLine("             CASE  ");
            // Quantity is the lot's when lots exist. Otherwise it is the item's net quantity, or 1
            // when that is NULL.
            str.AppendLine("                 WHEN itl.Quantidade IS NULL THEN ISNULL(it.QuantidadeLiquida, 1) ");
            str.AppendLine("                 ELSE ISNULL(itl.Quantidade, 0) ");
            str.AppendLine("             END ");
            str.AppendLine("         ) AS QuantidadeLiquida, ");
            str.AppendLine("         SUM( ");
            // Gross value is the unit price times the quantity chosen by the same rule, so a price
            // of 5 on a lot of 4 gives 20.
            str.AppendLine("             ISNULL(it.ValorUnitario, 0) * ");
            str.AppendLine("             CASE  ");
            str.AppendLine("                 WHEN itl.Quantidade IS NULL THEN ISNULL(it.QuantidadeLiquida, 1) ");
            str.AppendLine("                 ELSE ISNULL(itl.Quantidade, 1) ");
            str.AppendLine("             END ");
            str.AppendLine("         ) AS ValorTotal, ");
            // The net value adds expenses, freight, ST, IPI, FCPST and surcharge to the gross and
            // subtracts the discount. For an item without lots: 100 gross + 10 freight - 5
            // discount = 105. A lot row takes these charges in its share of the item quantity.
            str.AppendLine("         SUM( ");
            str.AppendLine("             ( ");
            str.AppendLine("             ISNULL(it.ValorDespesas, 0) + ");
            str.AppendLine("             ISNULL(it.ValorFrete, 0) + ");
            str.AppendLine("             ISNULL(it.ValorSubstituicaoTributaria, 0) + ");
            str.AppendLine("             ISNULL(it.ValorIPI, 0) + ");
            str.AppendLine("             ISNULL(it.ValorFCPST, 0) + ");
            str.AppendLine("             ISNULL(it.ValorAcrescimo, 0) - ");
            str.AppendLine("             ISNULL(it.ValorDesconto, 0) ");
            str.AppendLine("             ) * CASE WHEN itl.Quantidade IS NULL THEN 1 ELSE itl.Quantidade / it.QuantidadeLiquida END + ");
            str.AppendLine("             ( ");
            str.AppendLine("                 ISNULL(it.ValorUnitario, 0) * ");
            str.AppendLine("                 CASE  ");
            str.AppendLine("                     WHEN itl.Quantidade IS NULL THEN ISNULL(it.QuantidadeLiquida, 1) ");
            str.AppendLine("                     ELSE ISNULL(itl.Quantidade, 1) ");
            str.AppendLine("                 END ");
            str.AppendLine("             ) ");
            str.AppendLine("         ) AS ValorLiquido ");
            str.AppendLine("     FROM TAB_NotasItens it ");
            str.AppendLine("     LEFT JOIN TAB_NotasItensLote itl ON itl.CodNotasItens = it.Cod ");
            str.AppendLine("     LEFT JOIN TAB_Culturas cult ON cult.Cod = it.CodCulturas ");
            str.AppendLine("     INNER JOIN TAB_Produtos prod ON prod.Cod = it.CodProdutos ");
            str.AppendLine("     GROUP BY  ");
            str.AppendLine("         it.Cod,  ");
            str.AppendLine("         it.CodProdutos,  ");
            str.AppendLine("         it.CodCulturas,  ");
            str.AppendLine("         cult.Descricao,  ");
            str.AppendLine("         it.CodNotas,  ");
            str.AppendLine("         it.CFOP,  ");
            str.AppendLine("         ISNULL(it.CodPedidos, 0),  ");
            // Lot rows with the same Lote text on one item fall into a single group, so their
            // quantities and values add up.
            str.AppendLine("         ISNULL(itl.Lote, ''),  ");
            str.AppendLine("         it.ValorICM ");
            str.AppendLine(" ) it ON it.CodNotas = nt.Cod ");
            str.AppendLine(" INNER JOIN CTE_ProdutosFornecedores proF ON it.CodProdutos = proF.CodProdutos ");
            // The INNER joins drop notes whose nature, client, product, product group, company or
            // client city has no match. The address, inscription, seller and CFOP configuration
            // joins are LEFT and only add columns.
            str.AppendLine(" INNER JOIN TAB_NaturezaOperacao nat ON nt.CodNaturezaOperacao = nat.Cod ");
            str.AppendLine(" INNER JOIN TAB_Clientes cli ON nt.CodClientes = cli.Cod ");
            str.AppendLine(" INNER JOIN TAB_Produtos prod ON it.CodProdutos = prod.Cod ");
            str.AppendLine(" INNER JOIN TAB_ProdutosGrupos grp ON prod.CodProdutosGrupos = grp.Cod ");
            str.AppendLine(" INNER JOIN TAB_Empresas emp ON nt.CodEmpresas = emp.Cod ");
            str.AppendLine(" INNER JOIN TAB_Cidades cid ON cli.CodCidades = cid.Cod ");
            str.AppendLine(" LEFT JOIN TAB_ClientesEnderecos cliEnd ON nt.CodClientesEnderecos = cliEnd.Cod ");
            str.AppendLine(" LEFT JOIN TAB_Cidades cidEnd ON cliEnd.CodCidades = cidEnd.Cod ");
            str.AppendLine(" LEFT JOIN TAB_ClientesInscricoes cliIns ON nt.CodClientesInscricoes = cliIns.Cod ");
            str.AppendLine(" LEFT JOIN TAB_Cidades cidIns ON cidIns.Cod = cliIns.CodCidades");
            str.AppendLine(" LEFT JOIN TAB_Funcionarios fun ON nt.CodVendedor = fun.Cod ");
            // If the CFOP configuration view holds several rows for one CFOP, each item row
            // repeats once per matching row.
            str.AppendLine(" LEFT JOIN TAB_ConfiguracaoIntegracaoCFOPViews cfCfop ON it.CFOP = cfCfop.CFOP");
            // Picks the original issue date when it is set and the issue date otherwise. Computing
            // it once here lets the SELECT and the date filter below use the same value.
            str.AppendLine(" OUTER APPLY (");
            str.AppendLine("    SELECT");
            str.AppendLine("        CASE");
            str.AppendLine("            WHEN ISNULL(nt.DataEmissaoOriginal, '') = '' THEN nt.DataEmissao");
            str.AppendLine("            ELSE nt.DataEmissaoOriginal");
            str.AppendLine("        END AS data_ven");
            str.AppendLine("    FROM TAB_Notas AS nt2");
            str.AppendLine("    WHERE nt.Cod = nt2.Cod");
            str.AppendLine(" ) AS oa_data_ven");
            // Excludes product groups with Classificacao 3 (NULL counts as 0 and stays) and keeps
            // only natures flagged IntegrarSumitomoChemical = 1.
            str.AppendLine(" WHERE ISNULL(grp.Classificacao, 0) <> 3 ");
            str.AppendLine("   AND nat.IntegrarSumitomoChemical = 1 ");
            str.AppendLine("  AND nt.CodEmpresas = " + CodigoNumerico(codi_rev));
            // Style 103 reads the text as dd/mm/yyyy, so FormatHelper.Data must produce that
            // order. Both bounds are inclusive and apply to the chosen issue date.
            str.AppendLine("  AND oa_data_ven.data_ven >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            str.AppendLine("  AND oa_data_ven.data_ven <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            return str.ToString();
        }

        /// <summary>
        /// Produces balances per product and lot for each day from CTE_Datas that falls inside the
        /// date range, for the given company.
        /// </summary>
        public static String Stock(String codi_rev, DateTime? dataInicial, DateTime? dataFinal) {
            StringBuilder str = new StringBuilder();
            // The WITH text is built from the same code and supplier type. It must define
            // CTE_Datas, CTE_ProdutosFornecedores and CTE_Disponivel, which the query uses by
            // name.
            str.Append(" WITH " + ImplantaHelper.RetornaCTEStock(codi_rev, ModelERP.TipoFornecedorAgrotoxico.SumitomoChemicalPastagem));
            str.Append(" SELECT ");
            str.AppendLine("     codi_rev, ");
            str.AppendLine("     codi_fab, ");
            str.AppendLine("     codi_pro, ");
            str.AppendLine("     desc_pro, ");
            str.AppendLine("     unid_pro, ");
            str.AppendLine("     cind_pro, ");
            str.AppendLine("     date_pro, ");
            str.AppendLine("     lote_pro, ");
            str.AppendLine("     dven_pro, ");
            // tipo_est is not in the outer GROUP BY, so balances of different stock types for the
            // same day and lot add up. A balance of 50 in one type and 20 in another gives 70.
            str.AppendLine("     SUM(qtde_pro) AS qtde_pro, ");
            str.AppendLine("     qtdi_pro ");
            str.AppendLine(" FROM ( ");
            // Every kardex movement of a lot and stock type yields the same balance for a given
            // day. DISTINCT reduces those copies to one row before the sum.
            str.AppendLine("         SELECT DISTINCT ");
            str.AppendLine("             kar.TipoEstoque AS tipo_est, ");
            str.AppendLine("             CONVERT(VARCHAR(20), est.CodEmpresas) AS codi_rev, ");
            str.AppendLine("             CONVERT(VARCHAR(20), prod.CodClientes) AS codi_fab, ");
            str.AppendLine("             CONVERT(VARCHAR(20), prod.CodProdutos) AS codi_pro, ");
            str.AppendLine("             CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro, ");
            str.AppendLine("             CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro, ");
            str.AppendLine("             CONVERT(VARCHAR(15), NULL) AS cind_pro, ");
            str.AppendLine("             CONVERT(VARCHAR(10), CTE_Datas.DataAtual, 23) AS date_pro, ");
            str.AppendLine("             CONVERT(VARCHAR(20), NULLIF(kar.Lote,'')) AS lote_pro, ");
            str.AppendLine("             CONVERT(VARCHAR(10), lote.Validade, 23) AS dven_pro, ");
            // A day earlier than any kardex row of that lot and stock type gets no row from the
            // OUTER APPLY and reports 0.
            str.AppendLine("             CONVERT(NUMERIC(18,3), ISNULL((oa.EstoqueAtual), 0)) AS qtde_pro, ");
            // qtdi_pro comes from CTE_Disponivel per product and company. It does not vary by day
            // or lot here and is grouped rather than summed.
            str.AppendLine("             CONVERT(NUMERIC(18, 3), ISNULL(disp.Disponivel, 0)) AS qtdi_pro ");
            str.AppendLine("         FROM CTE_Datas  ");
            // Crossing days with products gives a candidate row for each day and product. The
            // kardex join then repeats that row for each of the product's movements in the
            // company.
            str.AppendLine("         CROSS JOIN CTE_ProdutosFornecedores prod ");
            str.AppendLine("         INNER JOIN CTE_Disponivel disp ON disp.CodProdutos = prod.CodProdutos AND disp.CodEmpresas = prod.CodEmpresas ");
            str.AppendLine("         INNER JOIN TAB_ProdutosEstoque est ON est.CodProdutos = prod.CodProdutos AND est.CodEmpresas = prod.CodEmpresas ");
            str.AppendLine("         INNER JOIN TAB_ProdutosGrupos grp ON prod.CodProdutosGrupos = grp.Cod ");
            str.AppendLine("         INNER JOIN TAB_Kardex AS kar ON kar.CodProdutos = prod.CodProdutos AND kar.CodEmpresas = prod.CodEmpresas ");
            // Lot details match by product and lot name. A detail row with no company (NULL or 0)
            // matches any company; otherwise its company must equal the kardex company. Without a
            // match, dven_pro is NULL.
            str.AppendLine("         LEFT JOIN TAB_ProdutosLotesDetalhes AS lote ON prod.CodProdutos = lote.CodProdutos ");
            str.AppendLine("             AND kar.Lote = lote.Lote ");
            str.AppendLine("             AND kar.CodEmpresas = CASE ISNULL(lote.CodEmpresas,0) ");
            str.AppendLine("                                   WHEN 0 THEN kar.CodEmpresas ");
            str.AppendLine("                                   ELSE lote.CodEmpresas END ");
            str.AppendLine("          OUTER APPLY ( ");
            // Finds the latest kardex row of the same product, lot, company and stock type dated
            // on or before the day, taking the highest Cod first. Its EstoqueAtual is that day's
            // balance. NULL lots are matched to each other explicitly because equality is never
            // true on NULL.
            str.AppendLine("              SELECT TOP 1 ");
            str.AppendLine("                  k1.EstoqueAtual, ");
            str.AppendLine("                  k1.Custo ");
            str.AppendLine("              FROM TAB_Kardex k1 ");
            str.AppendLine("              WHERE k1.CodProdutos = kar.CodProdutos ");
            str.AppendLine("                  AND (k1.Lote = kar.Lote OR (k1.Lote IS NULL AND kar.Lote IS NULL)) ");
            str.AppendLine("                  AND k1.CodEmpresas = kar.CodEmpresas ");
            str.AppendLine("                  AND k1.TipoEstoque = kar.TipoEstoque ");
            str.AppendLine("                  AND k1.Data <= CTE_Datas.DataAtual ");
            str.AppendLine("              ORDER BY k1.Cod DESC, k1.Data DESC ");
            str.AppendLine("          ) AS oa ");
            // Only products with a TAB_ProdutosEstoque row of TipoEstoque 1 pass. The kardex stock
            // type itself is not filtered.
            str.AppendLine("          WHERE est.TipoEstoque = 1  ");
            str.AppendLine("              AND ISNULL(grp.Classificacao, 0) <> 3 ");
            // The company filter applies to the product CTE rows. The availability, stock and
            // kardex joins then follow through CodEmpresas.
            str.AppendLine("             AND prod.CodEmpresas = " + CodigoNumerico(codi_rev));
            // As in Invoice, the text is read as dd/mm/yyyy and both bounds are inclusive, here
            // applied to each generated day.
            str.AppendLine("             AND CTE_Datas.DataAtual >= CONVERT(DATE, '" + FormatHelper.Data(dataInicial) + "', 103)");
            str.AppendLine("             AND CTE_Datas.DataAtual <= CONVERT(DATE, '" + FormatHelper.Data(dataFinal) + "', 103)");
            str.AppendLine(" ) AS query ");
            str.AppendLine(" GROUP BY codi_rev, codi_fab, codi_pro, desc_pro, unid_pro, cind_pro, date_pro, lote_pro, dven_pro, qtdi_pro ");
            // MAXRECURSION 0 lifts SQL Server's default cap of 100 recursion levels for any
            // recursive CTE in this statement.
            str.AppendLine("OPTION (MAXRECURSION 0);");
            return str.ToString();
        }

        /// <summary>
        /// Garante que o código da revenda seja apenas um número inteiro antes de compor o sql
        /// </summary>
        private static String CodigoNumerico(String codi_rev) {
            long codigo;
            // NumberStyles.Integer allows surrounding spaces and a leading sign, so ' 42 ' gives
            // '42' and '-7' gives '-7'. The inputs '4.2', '1,000', null, empty text or a value
            // beyond the long range all return String.Empty. Formatting with the invariant culture
            // keeps the output as plain digits.
            if (long.TryParse(codi_rev, NumberStyles.Integer, CultureInfo.InvariantCulture, out codigo))
                return codigo.ToString(CultureInfo.InvariantCulture);
            return String.Empty;
        }
    }
}
