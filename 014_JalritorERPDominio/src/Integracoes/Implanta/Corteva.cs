/*
 * Builds T-SQL query text for a supplier data export and runs nothing itself. Each public method
 * takes a company code and, where relevant, a date range, and returns a whole batch: a CTE prefix
 * from ImplantaHelper followed by a SELECT whose aliases and CONVERT sizes fix the exported
 * columns. Distributor covers the company itself, Invoice covers invoice lines split by lot,
 * Billing covers monthly totals, Stock covers daily stock per lot, and CliAndProp covers the
 * customers. Each method passes the company code through CodigoRevenda before it reaches the SQL
 * text, and Invoice alone lets it be omitted.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System;
using System.Text;
using static Evvavex.Util.FormatHelper;

namespace Jalritor.ERP.Dominio.Integracoes.Implanta
{
    /// <summary>
    /// Every method here is static and builds its text in a fresh StringBuilder, so calls keep no
    /// state between them. The SQL refers to CTE names such as CTE_EmpresasIntegracao,
    /// CTE_ProdutosFornecedores and CTE_Datas that only the ImplantaHelper prefix defines, so the
    /// prefix and these queries have to agree on those names and on their columns.
    /// </summary>
    public static class Corteva
    {
        /// <summary>
        /// Turns the caller's company code into the literal that gets spliced into a WHERE clause.
        /// Only text that long.TryParse accepts is re-rendered from the parsed number. Anything
        /// else, including null or an empty string, becomes the SQL keyword NULL.
        /// </summary>
        private static string CodigoRevenda(string codi_rev)
        {
            long codigo;
            // "0042" becomes "42", and "12a" becomes "NULL". With the default ANSI_NULLS setting a
            // comparison such as emp.Cod = NULL is never true, so an unparsable code makes the
            // query return no rows instead of failing.
            return long.TryParse(codi_rev, out codigo) ? codigo.ToString() : "NULL";
        }

        /// <summary>
        /// Returns a query for one company's registration data. It yields at most one row, and only
        /// when the company is part of the integration set and has a city.
        /// </summary>
        public static string Distributor(string codi_rev)
        {
            StringBuilder sb = new StringBuilder();
            // The prefix is appended without a newline, and " SELECT " begins with a space, so the
            // text still splits correctly whatever the prefix ends with.
            sb.Append(ImplantaHelper.RetornaCTEEmpresasIntegracao(TipoFornecedorAgrotoxico.Corteva));

            sb.Append(" SELECT ");
            sb.AppendLine(" CONVERT(VARCHAR(20), emp.Cod) AS codi_rev, ");
            sb.AppendLine(" CONVERT(VARCHAR(60), emp.RazaoSocial) AS raza_rev, ");
            // Trade name and state registration become empty strings when missing, while the
            // email, for example, stays NULL.
            sb.AppendLine(" CONVERT(VARCHAR(60), ISNULL(emp.Descricao, '')) AS fant_rev, ");
            sb.AppendLine(" CONVERT(VARCHAR(20), ISNULL(emp.InscricaoEstadual, '')) AS inse_rev, ");
            sb.AppendLine(" CONVERT(VARCHAR(14), emp.CNPJ) AS cnpj_rev, ");
            sb.AppendLine(" CONVERT(VARCHAR(7), cid.CodCidadeIBGE) AS muni_rev, ");
            // The phone number passes through dbo.FUN_SomenteNumeros before it is cut to 15
            // characters.
            sb.AppendLine(" CONVERT(VARCHAR(15), dbo.FUN_SomenteNumeros(emp.Telefone)) AS fone_rev, ");
            sb.AppendLine(" CONVERT(VARCHAR(70), emp.Email) AS mail_rev ");
            sb.AppendLine(" FROM TAB_Empresas AS emp ");
            // This is an INNER JOIN, so a company with no matching city row yields no row at all.
            sb.AppendLine(" INNER JOIN TAB_Cidades AS cid ON emp.CodCidades = cid.Cod ");
            // Joining the prefix CTE is the only thing that limits the result to companies enabled
            // for this integration. A valid code for a company outside that set also returns
            // nothing.
            sb.AppendLine(" INNER JOIN CTE_EmpresasIntegracao AS empCorteva ON empCorteva.CodEmpresas = emp.Cod ");
            sb.AppendLine($" WHERE emp.Cod = {CodigoRevenda(codi_rev)}; ");

            return sb.ToString();
        }
        /// <summary>
        /// Returns one row per invoice item and lot for supplier products. Each row carries the
        /// invoice header, the operation, the product, the seller and the customer. When codi_rev
        /// is null, every company in the integration CTE is included. The date range is applied to
        /// the effective issue date.
        /// </summary>
        public static string Invoice(string codi_rev = null, DateTime? dataInicial = null, DateTime? dataFinal = null)
        {

            StringBuilder sb = new StringBuilder();
            sb.Append(ImplantaHelper.RetornaCTEEmpresasIntegracao(TipoFornecedorAgrotoxico.Corteva));
            // The first prefix is followed by a comma and a second CTE definition, so the two
            // together must form a single WITH list. CTE_ProdutosFornecedores also provides
            // codi_fab.
            sb.AppendLine($", {ImplantaHelper.RetornaCTEProdutosFornecedores(TipoFornecedorAgrotoxico.Corteva)}");
            sb.AppendLine("SELECT");
            sb.AppendLine("    CONVERT(VARCHAR(MAX), nt.Cod) AS codi_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(MAX), it.CodPedidos) AS codi_ped,");
            sb.AppendLine("    CONVERT(VARCHAR(20), nt.CodEmpresas) AS codi_rev,");
            sb.AppendLine("    CONVERT(VARCHAR(MAX), CTE_ProdutosFornecedores.CodClientes) AS codi_fab,");
            sb.AppendLine("    CONVERT(VARCHAR(2), nt.modelo) AS modl_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(14), emp.CNPJ) AS emit_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(20), nt.NumeroNota) AS nume_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(20), nt.Serie) AS seri_ven,");
            // When an invoice has no key, the placeholder 'registroSemId' is sent instead of NULL
            // or an empty string.
            sb.AppendLine("    CONVERT(VARCHAR(44), CASE WHEN ISNULL(nt.NFeID, '') <> '' THEN nt.NFeID ELSE 'registroSemId' END) AS chav_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(1), nat.FinalidadeNFe) AS fina_ven,");
            // data_ven comes from the OUTER APPLY further down, so the value sent is the same date
            // that the WHERE filter and the ORDER BY use.
            sb.AppendLine("    CONVERT(VARCHAR,CONVERT(DATE, oa_data_ven.data_ven, 126)) AS data_ven,");
            sb.AppendLine("    CONVERT(VARCHAR,CONVERT(DATE,");
            // The due date is the latest payment date recorded for the invoice. When the invoice
            // has no payment rows, it falls back to the issue date.
            sb.AppendLine("        ISNULL((SELECT TOP 1 data FROM TAB_NotasFormasPagamento pag WHERE pag.codNotas = nt.cod ORDER BY data DESC),");
            sb.AppendLine("        nt.DataEmissao), 126))");
            sb.AppendLine("    AS datv_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(MAX), NULL) AS obsv_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(MAX), CONVERT(VARCHAR, nt.NotaOrigem)) AS orig_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(20), NULL) AS codi_con,");
            sb.AppendLine("    CONVERT(VARCHAR(60), NULL) AS desc_con,");
            sb.AppendLine("    CONVERT(VARCHAR(1), NULL) AS tipo_con,");
            sb.AppendLine("    CONVERT(VARCHAR(60), NULL) AS praz_con,");
            sb.AppendLine("    CONVERT(VARCHAR(20), NULL) AS inde_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(60), NULL) AS dind_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(2), NULL) AS bund_ven,");
            sb.AppendLine("    CONVERT(NUMERIC(18, 9), NULL) AS cota_ven,");
            // Both columns carry the item CFOP without its dots, so "5.102" becomes "5102".
            // oper_ven allows 20 characters, and cfop_ven allows 4.
            sb.AppendLine("    CONVERT(VARCHAR(20), REPLACE(it.cfop, '.', '')) AS oper_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(4), REPLACE(it.cfop, '.', '')) AS cfop_ven,");
            // Situacao 'N' maps to 'A'. Every other value, including NULL, maps to 'C'.
            sb.AppendLine("    CONVERT(VARCHAR(1), CASE nt.Situacao WHEN 'N'");
            sb.AppendLine("        THEN 'A'");
            sb.AppendLine("        ELSE 'C'");
            sb.AppendLine("    END) AS stat_ven,");
            // The CPF is used when present; a NULL or empty CPF falls back to the CNPJ. The same
            // rule fills cnpj_cli below.
            sb.AppendLine("    CONVERT(VARCHAR(14), CASE ISNULL(cli.CPF, '') WHEN ''");
            sb.AppendLine("        THEN cli.CNPJ");
            sb.AppendLine("        ELSE cli.CPF");
            sb.AppendLine("    END) AS dest_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(60), nat.Descricao) AS desc_opr,");
            // Here the direction comes from the operation type (nat.Tipo), where 0 gives 'E' and
            // anything else gives 'S'. Billing instead takes it from the invoice's own Tipo.
            sb.AppendLine("    CONVERT(VARCHAR(1), CASE nat.Tipo WHEN 0");
            sb.AppendLine("        THEN 'E'");
            sb.AppendLine("        ELSE 'S'");
            sb.AppendLine("    END) AS sina_opr,");
            sb.AppendLine("    CONVERT(VARCHAR(20), nt.CodClientes) AS codi_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(MAX), it.CodProdutos) AS codi_pro,");
            sb.AppendLine("    CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro,");
            sb.AppendLine("    CONVERT(VARCHAR(8), prod.NCM) AS ncmp_pro,");
            sb.AppendLine("    CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro,");
            // The subquery takes a single barcode with TOP 1, and the column is NULL when the
            // product has none.
            sb.AppendLine("    CONVERT(VARCHAR(14), (SELECT TOP 1 br.CodigoBarra");
            sb.AppendLine("        FROM TAB_ProdutosCodigoBarra br");
            sb.AppendLine("        WHERE br.CodProdutos = it.CodProdutos)) AS barr_pro,");
            sb.AppendLine("    CONVERT(VARCHAR(15), NULL) AS cind_pro,");
            // The derived table turns a missing lot into '', and NULLIF turns it back into NULL
            // for output.
            sb.AppendLine("    CONVERT(VARCHAR(20), NULLIF(it.Lote, '')) AS lote_ivn,");
            // A product counts as seed ('S') when its group description contains "semente" or its
            // group Classificacao is 2. Every other product is 'D'.
            sb.AppendLine("    CONVERT(VARCHAR(1), CASE WHEN grp.Descricao LIKE '%semente%' OR grp.Classificacao = 2 THEN 'S' ELSE 'D' END) AS fsem_pro,");
            sb.AppendLine("    CONVERT(VARCHAR(60), NULL) AS trat_pro,");
            // Because it is the derived table's ValorICM, this is the ICMS prorated to the lot row
            // rather than the item's full ICMS.
            sb.AppendLine("    CONVERT(NUMERIC(18, 4), it.ValorICM) AS trib_ivn,");
            sb.AppendLine("    CONVERT(VARCHAR(20), NULL) AS codi_cul,");
            sb.AppendLine("    CONVERT(VARCHAR(60), NULL) AS desc_cul,");
            sb.AppendLine("    CONVERT(VARCHAR(20), NULL) AS crec_ivn,");
            sb.AppendLine("    CONVERT(VARCHAR(20), NULL) AS drec_ivn,");
            sb.AppendLine("    CONVERT(NUMERIC(18, 4), it.ValorTotal) AS pbru_ivn,");
            sb.AppendLine("    CONVERT(NUMERIC(18, 4), it.ValorLiquido) AS pliq_ivn,");
            sb.AppendLine("    CONVERT(NUMERIC(18, 3), it.QuantidadeLiquida) AS qtde_ivn,");
            // A seller code of 0 is sent as NULL, the same as a missing one.
            sb.AppendLine("    CONVERT(VARCHAR(20), NULLIF(nt.CodVendedor, 0)) AS codi_ved,");
            sb.AppendLine("    CONVERT(VARCHAR(60), NULLIF(fun.Descricao, '')) AS nome_ved,");
            sb.AppendLine("    CONVERT(VARCHAR(14), dbo.FUN_SomenteNumeros(NULLIF(fun.CPF, ''))) AS cpfc_ved,");
            // Each address part prefers the invoice's delivery address (cliEnd) when that part is
            // non-empty. Otherwise it takes the customer's main registration, and each part is
            // checked on its own.
            sb.AppendLine("    CONVERT(VARCHAR(60), CASE WHEN ISNULL(cliEnd.Endereco, '') <> ''");
            sb.AppendLine("        THEN cliEnd.Endereco");
            sb.AppendLine("        ELSE cli.Endereco END) AS enco_ivn,");
            sb.AppendLine("    CONVERT(VARCHAR(10), CASE WHEN ISNULL(cliEnd.EnderecoNumero, '') <> ''");
            sb.AppendLine("        THEN cliEnd.EnderecoNumero");
            sb.AppendLine("        ELSE ISNULL(cli.EnderecoNumero, NULL) END) AS nume_ivn,");
            sb.AppendLine("    CONVERT(VARCHAR(40), CASE WHEN ISNULL(cliEnd.Bairro, '') <> ''");
            sb.AppendLine("        THEN cliEnd.Bairro");
            sb.AppendLine("        ELSE ISNULL(cli.Bairro, NULL) END) AS bair_ivn,");
            sb.AppendLine("    CONVERT(VARCHAR(60), CASE WHEN ISNULL(cliEnd.EnderecoComplemento, '') <> ''");
            sb.AppendLine("        THEN cliEnd.EnderecoComplemento");
            sb.AppendLine("        ELSE ISNULL(cli.EnderecoComplemento, NULL) END) AS comp_ivn,");
            sb.AppendLine("    CONVERT(VARCHAR(9), CASE WHEN ISNULL(cliEnd.CEP, '') <> ''");
            sb.AppendLine("        THEN dbo.FUN_SomenteNumeros(cliEnd.CEP)");
            sb.AppendLine("        ELSE dbo.FUN_SomenteNumeros(ISNULL(cli.CEP, '')) END) AS cepc_ivn,");
            // The municipality is the invoice's own city when nt.CodCidades is above 0. Otherwise
            // it is the customer's city.
            sb.AppendLine("    convert(varchar(7), Case When isnull(nt.CodCidades,0) > 0 ");
            sb.AppendLine("          THEN cidNt.CodCidadeIBGE ");
            sb.AppendLine("         ELSE cid.CodCidadeIBGE END) AS muni_ivn,");
            sb.AppendLine("    CONVERT(VARCHAR(14), CASE ISNULL(cli.CPF, '') WHEN ''");
            sb.AppendLine("        THEN cli.CNPJ");
            sb.AppendLine("        ELSE cli.CPF END) AS cnpj_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(20),");
            // The state registration falls back to the first entry in TAB_ClientesInscricoes, and
            // then to the literal 'ISENTO'.
            sb.AppendLine("        CASE WHEN ISNULL(cli.InscricaoEstadual, '') <> ''");
            sb.AppendLine("        THEN cli.InscricaoEstadual");
            sb.AppendLine("        ELSE ISNULL((SELECT TOP 1 Inscricao FROM TAB_ClientesInscricoes WHERE CodClientes = cli.cod), 'ISENTO')");
            sb.AppendLine("        END) AS insc_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(65), cli.Descricao) AS nome_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(60), cli.Endereco) AS enco_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(10), NULL) AS nume_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(40), cli.Bairro) AS bair_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(60), NULL) AS comp_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(9), cli.CEP) AS cepc_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(7), cid.CodCidadeIBGE) AS muni_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(15),");
            // The landline is any phone of a type other than 3, and celu_cli below uses type 3. If
            // no phone is found, or the number is empty after FUN_SomenteNumeros, the value is
            // 'NAOINFORMADO'.
            sb.AppendLine("        ISNULL(NULLIF((SELECT TOP 1 dbo.FUN_SomenteNumeros(fone.Descricao) FROM TAB_Telefones fone");
            sb.AppendLine("        WHERE fone.CodCadastro = cli.Cod");
            sb.AppendLine("        AND fone.Tabela = 'TAB_Clientes' AND fone.CodTelefonesTipos <> 3), ''), 'NAOINFORMADO')");
            sb.AppendLine("    ) AS tele_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(15), NULL) AS tel2_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(15),");
            sb.AppendLine("        ISNULL(NULLIF((SELECT TOP 1 dbo.FUN_SomenteNumeros(Descricao) FROM TAB_Telefones fone");
            sb.AppendLine("        WHERE fone.CodCadastro = cli.cod");
            sb.AppendLine("        AND fone.CodTelefonesTipos = 3 AND fone.Tabela = 'TAB_Clientes'), ''), 'NAOINFORMADO')");
            sb.AppendLine("    ) AS celu_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(70),");
            // FUN_EmailCliente is called twice with the same arguments. An empty result gives
            // 'NAO_CADASTRADO'.
            sb.AppendLine("        CASE WHEN dbo.FUN_EmailCliente(cli.Cod, 2) = ''");
            sb.AppendLine("        THEN 'NAO_CADASTRADO'");
            sb.AppendLine("        ELSE dbo.FUN_EmailCliente(cli.Cod, 2)");
            sb.AppendLine("        END) AS emai_cli,");
            // A customer with no last-change date gets the fixed value '01/01/1900' instead of
            // NULL.
            sb.AppendLine("    ISNULL(cli.DataUltimaAlteracao, '01/01/1900') AS duma_cli,");
            // A missing birth date gives an empty string. The value is otherwise the DATE
            // converted to text.
            sb.AppendLine("    ISNULL(CONVERT(VARCHAR,CONVERT(DATE, cli.DataNascimento, 126)),'') AS dnac_cli");
            sb.AppendLine("FROM TAB_Notas nt");
            sb.AppendLine("INNER JOIN (");
            // Splits each invoice item into one row per lot through the LEFT JOIN below. An item
            // with no lot rows keeps a single row with itl.Quantidade NULL and its full values.
            // For a lot row, each amount is scaled by itl.Quantidade / it.QuantidadeLiquida.
            sb.AppendLine("    SELECT it.CodNotas, it.CodProdutos, ISNULL(it.CodPedidos, 0) AS CodPedidos, it.CFOP,");
            sb.AppendLine("        it.ValorICM AS ValorICM_Item,");
            // For an item of 10 units with ICMS 50, lots of 6 and 4 give ICMS of 30 and 20. An
            // item with no lots keeps its 50.
            sb.AppendLine("        SUM(CASE WHEN itl.Quantidade IS NULL THEN");
            sb.AppendLine("            it.ValorICM");
            sb.AppendLine("        ELSE");
            sb.AppendLine("            it.ValorICM * (itl.Quantidade / it.QuantidadeLiquida)");
            sb.AppendLine("        END) AS ValorICM,");
            sb.AppendLine("        ISNULL(itl.Lote, '') AS Lote,");
            // A lot row carries the lot quantity. An item without lots carries its own quantity,
            // or 1 when that is NULL.
            sb.AppendLine("        SUM(CASE WHEN itl.Quantidade IS NULL THEN ISNULL(it.QuantidadeLiquida, 1)");
            sb.AppendLine("            ELSE ISNULL(itl.Quantidade, 0) END) AS QuantidadeLiquida,");
            // The gross value is the unit price times the row quantity. At a unit price of 5, the
            // lots of 6 and 4 give 30 and 20.
            sb.AppendLine("        SUM(ISNULL(it.ValorUnitario, 0)");
            sb.AppendLine("            * (CASE WHEN itl.Quantidade IS NULL THEN ISNULL(it.QuantidadeLiquida, 1)");
            sb.AppendLine("                ELSE ISNULL(itl.Quantidade, 1) END)");
            sb.AppendLine("        ) AS ValorTotal,");
            // The net value is the charges scaled by the lot share, minus the scaled discount and
            // rebate, plus the gross value. With charges of 10, a discount of 20 and no rebate on
            // 10 units at 5, the lot of 6 gets 6 - 12 + 30 = 24.
            sb.AppendLine("        SUM((ISNULL(it.ValorDespesas, 0) ");
            sb.AppendLine("            + ISNULL(it.ValorFrete, 0) ");
            sb.AppendLine("            + ISNULL(it.ValorSubstituicaoTributaria, 0) ");
            sb.AppendLine("            + ISNULL(it.ValorIPI, 0) ");
            sb.AppendLine("            + ISNULL(it.ValorAcrescimo, 0)) * CASE WHEN itl.Quantidade IS NULL THEN 1");
            sb.AppendLine("                ELSE CONVERT(NUMERIC(19, 4), itl.Quantidade) / CONVERT(NUMERIC(19, 4), it.QuantidadeLiquida) END");
            // The charges above, the discount and the rebate are prorated by lot share in the same
            // way as ICMS. A discount of 20 over lots of 6 and 4 of 10 units becomes 12 and 8.
            sb.AppendLine("            - ISNULL(CONVERT(NUMERIC(19, 4), it.ValorDesconto) * CASE WHEN itl.Quantidade IS NULL THEN 1");
            sb.AppendLine("                ELSE CONVERT(NUMERIC(19, 4), itl.Quantidade) / CONVERT(NUMERIC(19, 4), it.QuantidadeLiquida) END, 0) ");
            sb.AppendLine("            - ISNULL(CONVERT(NUMERIC(19, 4), it.ValorAbatimento) * CASE WHEN itl.Quantidade IS NULL THEN 1");
            sb.AppendLine("                ELSE CONVERT(NUMERIC(19, 4), itl.Quantidade) / CONVERT(NUMERIC(19, 4), it.QuantidadeLiquida) END, 0)");
            sb.AppendLine("            + (ISNULL(it.ValorUnitario, 0)");
            sb.AppendLine("                * (CASE WHEN itl.Quantidade IS NULL THEN ISNULL(it.QuantidadeLiquida, 1)");
            sb.AppendLine("                    ELSE ISNULL(itl.Quantidade, 1) END)");
            sb.AppendLine("            )) AS ValorLiquido");
            sb.AppendLine("    FROM TAB_NotasItens it");
            // A LEFT JOIN is used so that items with no lot records are not dropped.
            sb.AppendLine("    LEFT JOIN TAB_NotasItensLote itl ON itl.CodNotasItens = it.Cod");
            sb.AppendLine("    INNER JOIN TAB_Produtos prod ON prod.Cod = it.CodProdutos");
            // The grouping is by item (it.Cod) and by lot name. Two lot records with the same name
            // on one item are therefore summed into one row, and a NULL lot groups together with
            // ''.
            sb.AppendLine("    GROUP BY it.Cod, it.CodProdutos, it.CodNotas, it.CFOP, ISNULL(it.CodPedidos, 0), ISNULL(itl.Lote, ''), it.ValorICM");
            sb.AppendLine(") it ON it.CodNotas = nt.Cod");
            // Only products listed in the prefix CTE for this supplier get through. Invoices with
            // no such item produce no rows.
            sb.AppendLine("INNER JOIN CTE_ProdutosFornecedores ON it.CodProdutos = CTE_ProdutosFornecedores.CodProdutos");
            sb.AppendLine("INNER JOIN TAB_NaturezaOperacao nat ON nt.CodNaturezaOperacao = nat.Cod");
            sb.AppendLine("INNER JOIN TAB_Clientes cli ON nt.CodClientes = cli.Cod");
            sb.AppendLine("INNER JOIN TAB_Produtos prod ON it.CodProdutos = prod.Cod");
            sb.AppendLine("INNER JOIN TAB_ProdutosGrupos grp ON prod.CodProdutosGrupos = grp.Cod");
            sb.AppendLine("INNER JOIN TAB_Empresas emp ON nt.CodEmpresas = emp.Cod");
            sb.AppendLine("INNER JOIN CTE_EmpresasIntegracao AS empCorteva ON empCorteva.CodEmpresas = emp.Cod");
            // These are INNER JOINs, so an invoice whose customer has no city, or whose product
            // has no group, is left out.
            sb.AppendLine("INNER JOIN TAB_Cidades cid ON cli.CodCidades = cid.Cod");
            // The delivery address, inscription, seller and invoice city are optional. A missing
            // one only leaves NULLs for the fallbacks above to handle.
            sb.AppendLine("LEFT JOIN TAB_ClientesEnderecos cliEnd ON nt.CodClientesEnderecos = cliEnd.Cod");
            sb.AppendLine("LEFT JOIN TAB_Cidades cidEnd ON cliEnd.CodCidades = cidEnd.Cod");
            sb.AppendLine("LEFT JOIN TAB_ClientesInscricoes cliIns ON nt.CodClientesInscricoes = cliIns.Cod");
            sb.AppendLine("LEFT JOIN TAB_Funcionarios fun ON nt.CodVendedor = fun.Cod");
            sb.AppendLine("LEFT JOIN TAB_Cidades cidNt on nt.CodCidades = cidNt.Cod");
            // Works out the effective issue date once per invoice. The original issue date is used
            // when present; otherwise the issue date is used.
            sb.AppendLine("OUTER APPLY (");
            sb.AppendLine("    SELECT");
            sb.AppendLine("        CASE");
            sb.AppendLine("            WHEN ISNULL(nt.DataEmissaoOriginal, '') = '' THEN nt.DataEmissao");
            sb.AppendLine("            ELSE nt.DataEmissaoOriginal");
            sb.AppendLine("        END AS data_ven");
            sb.AppendLine("    FROM TAB_Notas AS nt2");
            sb.AppendLine("    WHERE nt.Cod = nt2.Cod");
            sb.AppendLine(") AS oa_data_ven");
            sb.AppendLine("WHERE");
            // Groups with Classificacao 3 are excluded, with NULL treated as 0. The operation must
            // also be flagged IntegrarCorteva = 1.
            sb.AppendLine("    ISNULL(grp.Classificacao, 0) <> 3");
            sb.AppendLine("    AND nat.IntegrarCorteva = 1");
            // The company filter is added only when a code is given. A given but unparsable code
            // becomes "= NULL" and matches nothing.
            if (codi_rev != null)
                sb.AppendLine($"    AND nt.CodEmpresas = {CodigoRevenda(codi_rev)}");
            // Both bounds are parsed with SQL Server style 103 (dd/mm/yyyy), so the text Data
            // returns has to be in that layout. The two comparisons make the range inclusive at
            // both ends.
            sb.AppendLine($"    AND oa_data_ven.data_ven >= CONVERT(DATE, '{Data(dataInicial)}', 103)");
            sb.AppendLine($"    AND oa_data_ven.data_ven <= CONVERT(DATE, '{Data(dataFinal)}', 103)");
            sb.AppendLine("ORDER BY");
            sb.AppendLine("    data_ven,");
            sb.AppendLine("    nume_ven;");

            return sb.ToString();
        }


        /// <summary>
        /// Returns monthly totals for one company, grouped by model, CFOP, direction, NCM and
        /// operation description. The inner query computes one row per item of each normal ('N')
        /// invoice, and the outer query sums those rows per group.
        /// </summary>
        public static string Billing(string codi_rev, DateTime? dataInicial, DateTime? dataFinal)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(ImplantaHelper.RetornaCTEEmpresasIntegracao(TipoFornecedorAgrotoxico.Corteva));
            sb.AppendLine("SELECT");
            sb.AppendLine("    CONVERT(VARCHAR(20), codi_rev) AS codi_rev,");
            sb.AppendLine("    CONVERT(INTEGER, ano_ven) AS ano_ven,");
            sb.AppendLine("    CONVERT(INTEGER, mes_ven) AS mes_ven,");
            // An empty model is sent as '01' for incoming ('E') rows and as '55' for outgoing
            // ones.
            sb.AppendLine("    CONVERT(VARCHAR(2), (CASE");
            sb.AppendLine("        WHEN ISNULL(modl_ven, '') = ''");
            sb.AppendLine("        THEN (CASE sina_opr WHEN 'E' THEN '01' ELSE '55' END)");
            sb.AppendLine("        ELSE modl_ven");
            sb.AppendLine("    END)) AS modl_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(20), cfop_ven) AS oper_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(4), cfop_ven) AS cfop_ven,");
            sb.AppendLine("    CONVERT(VARCHAR(60), desc_opr) AS desc_opr,");
            sb.AppendLine("    CONVERT(VARCHAR(8), ncmp_pro) AS ncmp_pro,");
            sb.AppendLine("    CONVERT(VARCHAR(1), sina_opr) AS sina_opr,");
            // Each item fills only one of the two value and volume pairs, as decided by the CASE
            // expressions below. Summing therefore keeps the two groups of invoices apart.
            sb.AppendLine("    CONVERT(DECIMAL(18,4), SUM(valf_ven)) AS valf_ven,");
            sb.AppendLine("    CONVERT(DECIMAL(18,3), SUM(volf_ven)) AS volf_ven,");
            sb.AppendLine("    CONVERT(DECIMAL(18,4), SUM(volu_ven)) AS volu_ven,");
            sb.AppendLine("    CONVERT(DECIMAL(18,3), SUM(volr_ven)) AS volr_ven");
            sb.AppendLine("FROM (");
            sb.AppendLine("    SELECT");
            sb.AppendLine("        nt.CodEmpresas AS codi_rev,");
            // Month and year come from the effective issue date, so a reissued invoice is counted
            // in the month of its original date.
            sb.AppendLine("        MONTH(oa_data_ven.data_ven) AS mes_ven,");
            sb.AppendLine("        YEAR(oa_data_ven.data_ven) AS ano_ven,");
            // When the item has no CFOP, the operation's CFOPDentro is used if the customer's
            // state equals the company's state, and CFOPFora otherwise. The dots are removed in
            // every case.
            sb.AppendLine("        CASE");
            sb.AppendLine("            WHEN ISNULL(it.CFOP, '') = ''");
            sb.AppendLine("            THEN (CASE");
            sb.AppendLine("                WHEN cid.Estado = cidEmp.Estado");
            sb.AppendLine("                THEN REPLACE(nat.CFOPDentro, '.', '')");
            sb.AppendLine("                ELSE REPLACE(nat.CFOPFora, '.', '')");
            sb.AppendLine("            END)");
            sb.AppendLine("            ELSE REPLACE(it.CFOP, '.', '')");
            sb.AppendLine("        END AS cfop_ven,");
            // The description comes first from the CFOP configuration table. Failing that, it is
            // the operation's Agrupamento when non-empty, and then its Descricao.
            sb.AppendLine("        CASE");
            sb.AppendLine("            WHEN ISNULL(cfCfop.DescricaoOperacao, '') != ''");
            sb.AppendLine("            THEN cfCfop.DescricaoOperacao");
            sb.AppendLine("            ELSE CONVERT(VARCHAR(60), ISNULL(NULLIF(nat.Agrupamento, ''), nat.Descricao))");
            sb.AppendLine("        END AS desc_opr,");
            sb.AppendLine("        CASE");
            sb.AppendLine("            WHEN nt.Tipo = 0");
            sb.AppendLine("            THEN 'E'");
            sb.AppendLine("            ELSE 'S'");
            sb.AppendLine("        END AS sina_opr,");
            sb.AppendLine("        nt.modelo AS modl_ven,");
            sb.AppendLine("        prod.NCM AS ncmp_pro,");
            // The subquery lists normal invoices whose customer has tipoPessoa 1 and a CNPJ equal
            // to one of the registered companies' CNPJs. Items of invoices outside that list go to
            // volu_ven and volr_ven, and items of listed invoices go to valf_ven and volf_ven.
            sb.AppendLine("        CASE");
            sb.AppendLine("            WHEN (it.codnotas NOT IN (");
            sb.AppendLine("                SELECT nt1.Cod");
            sb.AppendLine("                FROM tab_notas nt1");
            sb.AppendLine("                INNER JOIN TAB_Clientes cli ON nt1.CodClientes = cli.Cod");
            sb.AppendLine("                WHERE cli.CNPJ IN (SELECT CNPJ FROM TAB_Empresas)");
            sb.AppendLine("                AND nt1.situacao = 'N'");
            sb.AppendLine("                AND cli.tipoPessoa = 1");
            sb.AppendLine("            ))");
            // The item value adds expenses, freight, substitution tax, IPI and surcharge,
            // subtracts the discount, and adds unit price × quantity. For example, 10 × 3 + 2
            // freight - 1 discount = 31. Unlike Invoice, it is neither split by lot nor reduced by
            // ValorAbatimento.
            sb.AppendLine("            THEN ISNULL(");
            sb.AppendLine("                ISNULL(it.ValorDespesas, 0)");
            sb.AppendLine("                + ISNULL(it.ValorFrete, 0)");
            sb.AppendLine("                + ISNULL(it.ValorSubstituicaoTributaria, 0)");
            sb.AppendLine("                + ISNULL(it.ValorIPI, 0)");
            sb.AppendLine("                + ISNULL(it.ValorAcrescimo, 0)");
            sb.AppendLine("                - ISNULL(it.ValorDesconto, 0)");
            sb.AppendLine("                + (ISNULL(it.ValorUnitario, 0) * ISNULL(it.QuantidadeLiquida, 1)),");
            sb.AppendLine("            0)");
            sb.AppendLine("            ELSE 0");
            sb.AppendLine("        END AS volu_ven,");
            sb.AppendLine("        CASE");
            sb.AppendLine("            WHEN (it.codnotas NOT IN (");
            sb.AppendLine("                SELECT nt1.Cod");
            sb.AppendLine("                FROM tab_notas nt1");
            sb.AppendLine("                INNER JOIN TAB_Clientes cli ON nt1.CodClientes = cli.Cod");
            sb.AppendLine("                WHERE cli.CNPJ IN (SELECT CNPJ FROM TAB_Empresas)");
            sb.AppendLine("                AND nt1.situacao = 'N'");
            sb.AppendLine("                AND cli.tipoPessoa = 1");
            sb.AppendLine("            ))");
            sb.AppendLine("            THEN ISNULL(it.QuantidadeLiquida, 1)");
            sb.AppendLine("            ELSE 0");
            sb.AppendLine("        END AS volr_ven,");
            // This test is the exact opposite of the one for volu_ven, using the same subquery.
            // Each item therefore lands in exactly one pair and contributes 0 to the other.
            sb.AppendLine("        CASE");
            sb.AppendLine("            WHEN (it.codnotas IN (");
            sb.AppendLine("                SELECT nt1.Cod");
            sb.AppendLine("                FROM tab_notas nt1");
            sb.AppendLine("                INNER JOIN TAB_Clientes cli ON nt1.CodClientes = cli.Cod");
            sb.AppendLine("                WHERE cli.CNPJ IN (SELECT CNPJ FROM TAB_Empresas)");
            sb.AppendLine("                AND nt1.situacao = 'N'");
            sb.AppendLine("                AND cli.tipoPessoa = 1");
            sb.AppendLine("            ))");
            sb.AppendLine("            THEN ISNULL(");
            sb.AppendLine("                ISNULL(it.ValorDespesas, 0)");
            sb.AppendLine("                + ISNULL(it.ValorFrete, 0)");
            sb.AppendLine("                + ISNULL(it.ValorSubstituicaoTributaria, 0)");
            sb.AppendLine("                + ISNULL(it.ValorIPI, 0)");
            sb.AppendLine("                + ISNULL(it.ValorAcrescimo, 0)");
            sb.AppendLine("                - ISNULL(it.ValorDesconto, 0)");
            sb.AppendLine("                + (ISNULL(it.ValorUnitario, 0) * ISNULL(it.QuantidadeLiquida, 1)),");
            sb.AppendLine("            0)");
            sb.AppendLine("            ELSE 0");
            sb.AppendLine("        END AS valf_ven,");
            sb.AppendLine("        CASE");
            sb.AppendLine("            WHEN (it.codnotas IN (");
            sb.AppendLine("                SELECT nt1.Cod");
            sb.AppendLine("                FROM tab_notas nt1");
            sb.AppendLine("                INNER JOIN TAB_Clientes cli ON nt1.CodClientes = cli.Cod");
            sb.AppendLine("                WHERE cli.CNPJ IN (SELECT CNPJ FROM TAB_Empresas)");
            sb.AppendLine("                AND nt1.situacao = 'N'");
            sb.AppendLine("                AND cli.tipoPessoa = 1");
            sb.AppendLine("            ))");
            sb.AppendLine("            THEN ISNULL(it.QuantidadeLiquida, 1)");
            sb.AppendLine("            ELSE 0");
            sb.AppendLine("        END AS volf_ven");
            sb.AppendLine("    FROM TAB_Notas nt");
            sb.AppendLine("    INNER JOIN TAB_NotasItens it ON it.CodNotas = nt.Cod");
            sb.AppendLine("    INNER JOIN TAB_Produtos prod ON prod.Cod = it.CodProdutos");
            // Putting the classification test in the join condition drops items from group
            // classification 3. NULL is treated as 0.
            sb.AppendLine("    INNER JOIN tab_produtosgrupos grp ON prod.CodProdutosGrupos = grp.Cod AND ISNULL(grp.classificacao, 0) <> 3");
            sb.AppendLine("    INNER JOIN TAB_NaturezaOperacao nat ON nat.Cod = nt.CodNaturezaOperacao");
            sb.AppendLine("    INNER JOIN TAB_Clientes cli ON cli.Cod = nt.CodClientes");
            sb.AppendLine("    INNER JOIN TAB_Cidades cid ON cid.Cod = cli.CodCidades");
            sb.AppendLine("    INNER JOIN TAB_Empresas emp ON emp.Cod = nt.CodEmpresas");
            sb.AppendLine("    INNER JOIN TAB_Cidades cidEmp ON emp.CodCidades = cidEmp.Cod");
            sb.AppendLine("    INNER JOIN CTE_EmpresasIntegracao AS empCorteva ON empCorteva.CodEmpresas = Emp.Cod");
            // The configuration lookup matches the item's CFOP as stored, with its dots, and not
            // the cleaned cfop_ven.
            sb.AppendLine("    LEFT JOIN TAB_ConfiguracaoIntegracaoCFOPViews cfCfop ON it.CFOP = cfCfop.CFOP");
            // An APPLY with no FROM clause computes the effective date per row. That lets the
            // SELECT list and the WHERE clause share it.
            sb.AppendLine("    OUTER APPLY (");
            sb.AppendLine("        SELECT");
            sb.AppendLine("            CASE");
            sb.AppendLine("                WHEN ISNULL(nt.DataEmissaoOriginal, '') = ''");
            sb.AppendLine("                THEN nt.DataEmissao");
            sb.AppendLine("                ELSE nt.DataEmissaoOriginal");
            sb.AppendLine("            END AS data_ven");
            sb.AppendLine("    ) AS oa_data_ven");
            sb.AppendLine("    WHERE");
            sb.AppendLine("        nt.Situacao = 'N'");
            sb.AppendLine("        AND nat.IntegrarCorteva = 1");
            // Unlike Invoice, the company code is required here. An unparsable code yields no
            // rows.
            sb.AppendLine($"        AND nt.CodEmpresas = {CodigoRevenda(codi_rev)}");
            sb.AppendLine($"    AND oa_data_ven.data_ven >= CONVERT(DATE, '{Data(dataInicial)}', 103)");
            sb.AppendLine($"    AND oa_data_ven.data_ven <= CONVERT(DATE, '{Data(dataFinal)}', 103)");
            sb.AppendLine(") AS Dados");
            // desc_opr is part of the grouping, so two operations with the same CFOP but different
            // descriptions give separate rows.
            sb.AppendLine("GROUP BY");
            sb.AppendLine("    codi_rev,");
            sb.AppendLine("    ano_ven,");
            sb.AppendLine("    mes_ven,");
            sb.AppendLine("    modl_ven,");
            sb.AppendLine("    cfop_ven,");
            sb.AppendLine("    sina_opr,");
            sb.AppendLine("    ncmp_pro,");
            sb.AppendLine("    desc_opr");
            sb.AppendLine("ORDER BY");
            sb.AppendLine("    mes_ven,");
            sb.AppendLine("    ano_ven;");

            return sb.ToString();
        }

        /// <summary>
        /// Returns the stock position per product, lot and day for one company. The prefix supplies
        /// the dates and the product list, plus a CTE_Disponivel that gives qtdi_pro. Each date is
        /// crossed with each product. The stock on a date is the latest Kardex balance for that
        /// product and lot on or before that date.
        /// </summary>
        public static string Stock(string codi_rev, DateTime? dataInicial, DateTime? dataFinal)
        {
            StringBuilder sb = new StringBuilder();
            // The company code and supplier go into RetornaCTEStock. The prefix must define
            // CTE_Datas, CTE_ProdutosFornecedores, CTE_Disponivel and CTE_EmpresasIntegracao,
            // because all four are referenced below.
            sb.AppendLine(ImplantaHelper.RetornaCTEStock(codi_rev, TipoFornecedorAgrotoxico.Corteva));

            sb.AppendLine("SELECT codi_rev, codi_fab, codi_pro, desc_pro, unid_pro, ncmp_pro, barr_pro, cind_pro, date_pro,");
            sb.AppendLine("       fsem_pro, trat_pro, SUM(qtde_pro) AS qtde_pro, qtdi_pro, qttr_pro, qtbl_pro, lote_pro");
            sb.AppendLine("FROM (");
            // The Kardex join gives one row per movement. DISTINCT collapses the movements of the
            // same lot on the same date into a single row.
            sb.AppendLine("    SELECT DISTINCT");
            sb.AppendLine("           CONVERT(VARCHAR(20), kar.CodEmpresas) AS codi_rev,");
            sb.AppendLine("           CONVERT(VARCHAR(MAX), prod.CodClientes) AS codi_fab,");
            sb.AppendLine("           CONVERT(VARCHAR(MAX), prod.CodProdutos) AS codi_pro,");
            sb.AppendLine("           CONVERT(VARCHAR(8), prod.NCM) AS ncmp_pro,");
            sb.AppendLine("           CONVERT(VARCHAR(60), prod.Descricao) AS desc_pro,");
            sb.AppendLine("           CONVERT(VARCHAR(10), prod.UnidadeVenda) AS unid_pro,");
            sb.AppendLine("           CONVERT(VARCHAR(14), (");
            sb.AppendLine("               SELECT TOP 1 br.CodigoBarra");
            sb.AppendLine("               FROM TAB_ProdutosCodigoBarra br");
            sb.AppendLine("               WHERE br.CodProdutos = prod.CodProdutos");
            sb.AppendLine("           )) AS barr_pro,");
            sb.AppendLine("           CONVERT(VARCHAR(15), NULL) AS cind_pro,");
            // date_pro is a date rendered as text. The outer filter and the ORDER BY work on that
            // text.
            sb.AppendLine("           CONVERT(VARCHAR,CONVERT(DATE, CTE_Datas.dataAtual, 126)) AS date_pro,");
            sb.AppendLine("           CONVERT(VARCHAR(20), NULLIF(kar.Lote, '')) AS lote_pro,");
            // Takes the last balance of the same product, lot, company and stock type dated on or
            // before the row's date. It is 0 when there is no earlier movement.
            sb.AppendLine("           CONVERT(NUMERIC(18, 3), ISNULL((");
            sb.AppendLine("               SELECT TOP 1 k1.EstoqueAtual");
            sb.AppendLine("               FROM TAB_Kardex k1");
            sb.AppendLine("               WHERE k1.CodProdutos = kar.CodProdutos");
            // Equality never matches NULLs, so a NULL lot is matched explicitly against another
            // NULL lot.
            sb.AppendLine("                 AND (k1.Lote = kar.Lote OR (k1.Lote IS NULL AND kar.Lote IS NULL))");
            sb.AppendLine("                 AND k1.CodEmpresas = kar.CodEmpresas");
            sb.AppendLine("                 AND k1.TipoEstoque = kar.TipoEstoque");
            sb.AppendLine("                 AND k1.Data <= CTE_Datas.dataAtual");
            // Ordering by Cod first means the most recently inserted movement wins, even over one
            // with a later Data on the same day.
            sb.AppendLine("               ORDER BY k1.Cod DESC, k1.Data DESC");
            sb.AppendLine("           ), 0)) AS qtde_pro,");
            sb.AppendLine("           CONVERT(NUMERIC(18, 3), ISNULL(CTE_Disponivel.Disponivel, 0)) AS qtdi_pro,");
            // Quantities in transit and blocked are always reported as 0.
            sb.AppendLine("           CONVERT(NUMERIC(18, 3), 0) AS qttr_pro,");
            sb.AppendLine("           CONVERT(NUMERIC(18, 3), 0) AS qtbl_pro,");
            sb.AppendLine("           CONVERT(VARCHAR(60), NULL) AS trat_pro,");
            sb.AppendLine("           CONVERT(VARCHAR(1),");
            sb.AppendLine("               CASE WHEN grp.Descricao LIKE '%semente%' OR grp.Classificacao = 2 THEN 'S' ELSE 'D' END");
            sb.AppendLine("           ) AS fsem_pro");
            sb.AppendLine("    FROM CTE_Datas");
            // The CROSS JOIN repeats every supplier product for each date in CTE_Datas. A 30-day
            // range with 5 products starts from 150 combinations before the joins filter them.
            sb.AppendLine("    CROSS JOIN CTE_ProdutosFornecedores prod");
            sb.AppendLine("    INNER JOIN CTE_Disponivel ON CTE_Disponivel.CodProdutos = prod.CodProdutos AND CTE_Disponivel.CodEmpresas = prod.CodEmpresas");
            // Only products with at least one Kardex movement for their company, and with a
            // CTE_Disponivel row, produce stock rows.
            sb.AppendLine("    INNER JOIN TAB_Kardex kar ON kar.CodProdutos = prod.CodProdutos AND kar.CodEmpresas = prod.CodEmpresas");
            sb.AppendLine("    INNER JOIN TAB_ProdutosGrupos grp ON prod.CodProdutosGrupos = grp.Cod");
            sb.AppendLine("    INNER JOIN CTE_EmpresasIntegracao AS empCorteva ON empCorteva.CodEmpresas = kar.CodEmpresas");
            // Only stock type 1 is reported. The balance lookup above is restricted to that same
            // type through kar.TipoEstoque.
            sb.AppendLine("    WHERE kar.TipoEstoque = 1");
            sb.AppendLine("      AND ISNULL(grp.Classificacao, 0) <> 3");
            sb.AppendLine(") Dados");
            // These filters apply to the inner query's output columns. Both date bounds are
            // inclusive.
            sb.AppendLine("WHERE codi_rev = " + CodigoRevenda(codi_rev));
            sb.AppendLine($"    AND date_pro >= CONVERT(DATE, '{Data(dataInicial)}', 103)");
            sb.AppendLine($"    AND date_pro <= CONVERT(DATE, '{Data(dataFinal)}', 103)");
            // qtde_pro is the only column left out of the grouping. Rows that end up equal in
            // everything else are summed, so a lot stored as '' with 5 units and a NULL lot with 3
            // units both become a NULL lot with 8.
            sb.AppendLine("GROUP BY codi_rev, codi_fab, codi_pro, desc_pro, unid_pro, ncmp_pro, barr_pro, cind_pro, date_pro,");
            sb.AppendLine("         fsem_pro, trat_pro, qtdi_pro, qttr_pro, qtbl_pro, lote_pro");
            sb.AppendLine("ORDER BY");
            sb.AppendLine("    date_pro,");
            sb.AppendLine("    codi_pro");
            // MAXRECURSION 0 removes SQL Server's default limit of 100 recursion levels for the
            // CTEs in this statement.
            sb.AppendLine("OPTION (MAXRECURSION 0);");

            return sb.ToString();
        }
        /// <summary>
        /// Returns the customers of one company that have at least one invoice of model 55, 65, 2D
        /// or 01 containing a supplier product. Every column depends only on the customer and the
        /// single company code. DISTINCT collapses the per-item rows into one row per customer.
        /// </summary>
        public static string CliAndProp(string codi_rev)
        {
            StringBuilder sb = new StringBuilder();
            sb.Append(ImplantaHelper.RetornaCTEEmpresasIntegracao(TipoFornecedorAgrotoxico.Corteva));
            // Like Invoice, the two prefixes are joined with a comma into a single WITH list.
            sb.AppendLine($", {ImplantaHelper.RetornaCTEProdutosFornecedores(TipoFornecedorAgrotoxico.Corteva)}");
            sb.AppendLine("SELECT DISTINCT");
            sb.AppendLine("    CONVERT(VARCHAR(20), nt.CodEmpresas) AS codi_rev,");
            sb.AppendLine("    CONVERT(VARCHAR(20), cli.Cod) AS codi_cli,");
            // TipoPessoa 0 or NULL gives the CPF, and 1 gives the CNPJ. Any other value leaves
            // cnpj_cli NULL.
            sb.AppendLine("    CONVERT(VARCHAR(14), CASE ISNULL(cli.TipoPessoa, 0) ");
            sb.AppendLine("        WHEN 0 THEN CONVERT(VARCHAR(14), cli.CPF)");
            sb.AppendLine("        WHEN 1 THEN CONVERT(VARCHAR(14), cli.CNPJ)");
            sb.AppendLine("    END) AS cnpj_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(20), ");
            sb.AppendLine("        CASE WHEN ISNULL(cli.InscricaoEstadual, '') <> ''");
            sb.AppendLine("            THEN cli.InscricaoEstadual");
            sb.AppendLine("            ELSE ISNULL((SELECT TOP 1 Inscricao FROM TAB_ClientesInscricoes WHERE CodClientes = cli.cod), 'ISENTO')");
            sb.AppendLine("        END) AS insc_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(65), cli.Descricao) AS nome_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(60), cli.Endereco) AS enco_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(10), NULL) AS nume_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(40), cli.Bairro) AS bair_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(60), NULL) AS comp_cli,");
            // Unlike Invoice, the CEP passes through FUN_SomenteNumeros here.
            sb.AppendLine("    CONVERT(VARCHAR(9), dbo.FUN_SomenteNumeros(cli.CEP)) AS cepc_cli,");
            sb.AppendLine("    CONVERT(CHAR(7), cid.CodCidadeIBGE) AS muni_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(15), ");
            sb.AppendLine("        ISNULL(NULLIF((SELECT TOP 1 dbo.FUN_SomenteNumeros(fone.Descricao) FROM TAB_Telefones fone ");
            sb.AppendLine("            WHERE fone.CodCadastro = cli.Cod ");
            sb.AppendLine("            AND fone.Tabela = 'TAB_Clientes' AND fone.CodTelefonesTipos <> 3), ''), 'NAOINFORMADO')");
            sb.AppendLine("    ) AS tele_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(15), NULL) AS tel2_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(15), ");
            sb.AppendLine("        ISNULL(NULLIF((SELECT TOP 1 dbo.FUN_SomenteNumeros(Descricao) FROM TAB_Telefones fone ");
            sb.AppendLine("            WHERE fone.CodCadastro = cli.cod ");
            sb.AppendLine("            AND fone.CodTelefonesTipos = 3 AND fone.Tabela = 'TAB_Clientes'), ''), 'NAOINFORMADO')");
            sb.AppendLine("    ) AS celu_cli,");
            sb.AppendLine("    CONVERT(VARCHAR(70), ");
            sb.AppendLine("        CASE ");
            sb.AppendLine("            WHEN dbo.FUN_EmailCliente(cli.Cod, 2) = '' THEN 'NAO_CADASTRADO' ");
            sb.AppendLine("            ELSE dbo.FUN_EmailCliente(cli.Cod, 2)");
            sb.AppendLine("        END) AS emai_cli,");
            // The last-change date is returned as DATETIME, with '01/01/1900' standing in for
            // NULL. The birth date stays a DATE and may be NULL.
            sb.AppendLine("    CONVERT(DATETIME, ISNULL(cli.DataUltimaAlteracao, '01/01/1900')) AS duma_cli,");
            sb.AppendLine("    CONVERT(DATE, cli.DataNascimento, 126) AS dnac_cli");
            sb.AppendLine("FROM TAB_Clientes AS cli");
            // The model filter sits in the join, so invoices of other models never bring a
            // customer into the result.
            sb.AppendLine("INNER JOIN TAB_Notas AS nt ON nt.CodClientes = cli.Cod AND nt.Modelo IN('55','65','2D','01')");
            sb.AppendLine("INNER JOIN TAB_NotasItens AS it ON nt.Cod = it.CodNotas");
            sb.AppendLine("INNER JOIN CTE_ProdutosFornecedores ON it.CodProdutos = CTE_ProdutosFornecedores.CodProdutos");
            sb.AppendLine("INNER JOIN TAB_Cidades AS cid ON cli.CodCidades = cid.Cod");
            // Company membership is checked through the function
            // corteva.FUN_EmpresasIntegracaoCorteva, matched on its Cod column, and not through
            // the CTE_EmpresasIntegracao prefix.
            sb.AppendLine("INNER JOIN corteva.FUN_EmpresasIntegracaoCorteva() AS corteva ON nt.CodEmpresas = corteva.Cod");
            // An unparsable company code becomes "= NULL", so the query returns no customers.
            sb.AppendLine($"WHERE nt.CodEmpresas = {CodigoRevenda(codi_rev)}");
            sb.AppendLine("ORDER BY nome_cli");

            return sb.ToString();
        }
    }

}
