/*
 * Builds SQL Server query text for the Implanta integration and turns query results into JSON.
 * Json runs a query into a DataTable, drops the data_filtro column and cleans one description
 * column through AjustarDescricaoCFOP before serializing the table. The Retorna methods return CTE
 * fragments as strings, and RetornaCTEStock chains the optional company-list CTE, the date CTE and
 * its own product and availability CTEs into one WITH sequence. Each CTE builder ends with a
 * closing parenthesis rather than a SELECT, so its text must be followed by a final statement
 * before it can run.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.Text;
using Evvavex.Serialization.Json;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.Integracoes.Implanta
{
    /// <summary>
    /// Holds no fields, so calls share no state; each method builds its own objects per call.
    /// </summary>
    static class ImplantaHelper
    {
        /// <summary>
        /// Extension on a SQL string: the text is executed as-is and the resulting table, after
        /// cleanup, is returned as a JSON serialization.
        /// </summary>
        public static object Json(this string sql)
        {
            DataBaseEntities d = new DataBaseEntities();
            // The table is named "tab"; the rest of this method only works with its columns and
            // rows.
            DataTable dt = d.GerarTabela(sql, "tab");
            // The data_filtro column is dropped so it never reaches the JSON output; queries
            // without it pass through unchanged.
            if (dt.Columns["data_filtro"] != null) dt.Columns.Remove("data_filtro");
            // Only one description column is cleaned: if both desc_opr and desc_ven exist,
            // desc_opr wins and desc_ven is left untouched.
            if (dt.Columns.Contains("desc_opr"))
            {
                dt = AjustarDescricaoCFOP(dt, "desc_opr");
            }            
            else if (dt.Columns.Contains("desc_ven"))
            {
                dt = AjustarDescricaoCFOP(dt, "desc_ven");
            }
            return JsonHelper.SerializeDataTable(dt);
        }
        /// <summary>
        /// Rewrites the given column in place on every row and returns the same table instance, so
        /// callers may ignore the return value.
        /// </summary>
        public static DataTable AjustarDescricaoCFOP(DataTable dt, string nomeColuna)
        {
            foreach (DataRow dataRow in dt.Rows)
            {
                // A database NULL arrives as DBNull.Value, which is not a C# null, so such rows
                // still enter this branch; DBNull.ToString() yields an empty string, which is then
                // written back.
                if(dataRow[nomeColuna] != null)
                {
                    string CFOP = dataRow[nomeColuna].ToString();
                    CFOP = Evvavex.Util.TextoHelper.RemoveAcentos(CFOP);
                    // Any asterisk still present after the TextoHelper steps is turned into a
                    // space; for example "VENDA*MERC" becomes "VENDA MERC".
                    CFOP = Evvavex.Util.TextoHelper.RemoveCaracteresEspeciais(CFOP).Replace('*', ' ');
                    dataRow[nomeColuna] = CFOP;                                         
                }
            }
            return dt;
        }
        /// <summary>
        /// Returns a DECLARE/SET pair followed by the opening WITH and CTE_EmpresasIntegracao,
        /// which yields the company codes the supplier's integration covers.
        /// </summary>
        public static string RetornaCTEEmpresasIntegracao(TipoFornecedorAgrotoxico fornecedorAgrotoxico)
        {
            StringBuilder sb = new StringBuilder();
            // For any other supplier the column name stays empty and is interpolated as such into
            // the SET statement.
            string colunaEmpresasIntegracao = "";
            // Only Ralsarex and Corteva map to a settings column.
            switch (fornecedorAgrotoxico)
            {
                case TipoFornecedorAgrotoxico.Ralsarex:
                    colunaEmpresasIntegracao = "EmpresasIntegracaoRalsarex";
                    break;
                case TipoFornecedorAgrotoxico.Corteva:
                    colunaEmpresasIntegracao = "EmpresasIntegracaoCorteva";
                    break;
            }
            sb.AppendLine($"DECLARE @EmpresasIntegracao NVARCHAR(MAX);");
            // Reads the supplier's comma-separated company list from the first
            // TAB_ConfiguradorGeral row.
            sb.AppendLine($"SET @EmpresasIntegracao = (SELECT TOP 1 {colunaEmpresasIntegracao} FROM TAB_ConfiguradorGeral);");
            sb.AppendLine("");
            sb.AppendLine("WITH CTE_EmpresasIntegracao AS (");
            sb.AppendLine("    SELECT Cod AS CodEmpresas");
            sb.AppendLine("    FROM TAB_Empresas");
            // The two branches are exclusive: a NULL setting selects every company, while a
            // non-NULL setting yields nothing here and the split list below supplies the codes.
            sb.AppendLine("    WHERE @EmpresasIntegracao IS NULL");
            sb.AppendLine("    UNION ALL");
            sb.AppendLine("    SELECT Cod AS CodEmpresas");
            sb.AppendLine("    FROM dbo.FUN_SplitString(@EmpresasIntegracao, ',')");
            sb.AppendLine(")");
            return sb.ToString();
        }
        /// <summary>
        /// Returns only the CTE body, with no leading comma or WITH, so the caller decides where it
        /// sits in the chain.
        /// </summary>
        public static string RetornaCTEProdutosFornecedores(TipoFornecedorAgrotoxico fornecedorAgrotoxico)
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(" CTE_ProdutosFornecedores AS (");
            sb.AppendLine("    SELECT ");
            sb.AppendLine("        pf.CodProdutos AS CodProdutos,");
            // Grouping by product with MAX keeps one row per product even when several configured
            // suppliers provide it, picking the highest client code.
            sb.AppendLine("        MAX(pf.CodClientes) AS CodClientes");
            sb.AppendLine("    FROM TAB_ProdutosFornecedores AS pf");
            sb.AppendLine("    INNER JOIN TAB_ConfiguracaoIntegracaoFornecedoresViews AS cf ON pf.CodClientes = cf.CodClientes ");
            // The supplier enum is embedded as its numeric id from EnumHelper, matched against the
            // Tipo column of the integration configuration view.
            sb.AppendLine($"   WHERE cf.Tipo = {Evvavex.Util.EnumHelper.RetornaIdDoEnumerado<TipoFornecedorAgrotoxico>(fornecedorAgrotoxico)}");
            sb.AppendLine("    GROUP BY pf.CodProdutos");
            sb.AppendLine(" )");
            return sb.ToString();
        }

        /// <summary>
        /// Recursive CTE yielding one row per day from 2013-01-01: row one is (2013-01-01,
        /// 2013-01-02), row two (2013-01-02, 2013-01-03), each new DataAtual being the previous
        /// Limite.
        /// </summary>
        public static string RetornaCTEDatas()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("CTE_Datas AS (");
            sb.AppendLine("    SELECT");
            // Day and month are both 01, so the literal reads the same under either day-first or
            // month-first date settings.
            sb.AppendLine("        CONVERT(DATE, '01/01/2013') AS DataAtual,");
            sb.AppendLine("        DATEADD(DAY, 1, CONVERT(DATE, '01/01/2013')) AS Limite");
            sb.AppendLine("    UNION ALL");
            sb.AppendLine("    SELECT");
            sb.AppendLine("        Limite,");
            sb.AppendLine("        DATEADD(DAY, 1, Limite)");
            sb.AppendLine("    FROM CTE_Datas");
            // Recursion stops once the next Limite would reach the current timestamp, so the last
            // row's Limite is still before now.
            sb.AppendLine("    WHERE DATEADD(DAY, 1, Limite) < CURRENT_TIMESTAMP");
            sb.AppendLine(")");
            return sb.ToString();
        }
        /// <summary>
        /// Builds the full CTE chain whose CTE_Disponivel gives the available quantity per supplier
        /// product for one company.
        /// </summary>
        public static string RetornaCTEStock(string codi_rev, TipoFornecedorAgrotoxico fornecedorAgrotoxico)
        {
            StringBuilder sb = new StringBuilder();
            if (fornecedorAgrotoxico == TipoFornecedorAgrotoxico.Ralsarex || fornecedorAgrotoxico == TipoFornecedorAgrotoxico.Corteva)
            {
                // Only these two suppliers get the company-list CTE; for the rest the returned
                // text begins directly with CTE_Datas AS, without a WITH keyword.
                sb.AppendLine(RetornaCTEEmpresasIntegracao(fornecedorAgrotoxico) + ",");
            }                
            long codigoEmpresa;
            // The company code is rewritten from the parsed number, so the SQL only receives a
            // plain integer or NULL; " 12 " becomes "12" because NumberStyles.Integer allows
            // surrounding spaces and a sign, while "12a" becomes NULL.
            string filtroEmpresa = long.TryParse(codi_rev, NumberStyles.Integer, CultureInfo.InvariantCulture, out codigoEmpresa)
                ? codigoEmpresa.ToString(CultureInfo.InvariantCulture)
                : "NULL";
            sb.AppendLine(RetornaCTEDatas());
            sb.AppendLine(", CTE_ProdutosFornecedores AS (");
            sb.AppendLine("    SELECT ");
            sb.AppendLine("        prodF.CodProdutos,");
            sb.AppendLine("        prod.Descricao,");
            sb.AppendLine("        prod.UnidadeVenda,");
            sb.AppendLine("        MAX(prodF.CodClientes) AS CodClientes,");
            sb.AppendLine("        emp.Cod AS CodEmpresas,");
            sb.AppendLine("        prod.CodProdutosGrupos,");
            sb.AppendLine("        prod.NCM");
            // The comma join with TAB_Empresas pairs every product with every company, and the
            // company filter below narrows it to the requested one.
            sb.AppendLine("    FROM TAB_Empresas AS emp, TAB_Produtos AS prod");
            sb.AppendLine("    INNER JOIN TAB_ProdutosFornecedores AS prodF ON prod.Cod = prodF.CodProdutos");
            sb.AppendLine("    INNER JOIN TAB_ConfiguracaoIntegracaoFornecedoresViews AS confV ON prodF.CodClientes = confV.CodClientes AND confV.Tipo = " + Evvavex.Util.EnumHelper.RetornaIdDoEnumerado<TipoFornecedorAgrotoxico>(fornecedorAgrotoxico).ToString());
            // With NULL, emp.Cod = NULL is never true under default ANSI_NULLS, so the CTE returns
            // no rows.
            sb.AppendLine("    WHERE emp.Cod = " + filtroEmpresa);
            sb.AppendLine("    GROUP BY prodF.CodProdutos, prod.Descricao, prod.UnidadeVenda, emp.Cod, prod.CodProdutosGrupos, prod.NCM");
            sb.AppendLine(")");
            sb.AppendLine(" ,CTE_Disponivel AS (");
            sb.AppendLine("    SELECT");
            sb.AppendLine("        CTE_ProdutosFornecedores.CodProdutos,");
            sb.AppendLine("        CTE_ProdutosFornecedores.CodEmpresas,");
            // Availability starts from summed stock of TipoEstoque 1, then subtracts each
            // committed quantity below; every term falls back to zero when its subquery finds
            // nothing.
            sb.AppendLine("        (ISNULL((SELECT SUM(EST1.ESTOQUEATUAL)");
            sb.AppendLine("                 FROM TAB_PRODUTOSESTOQUE EST1");
            sb.AppendLine("                 WHERE EST1.CODPRODUTOS = CTE_ProdutosFornecedores.CodProdutos");
            sb.AppendLine("                   AND EST1.CODEMPRESAS IN (CTE_ProdutosFornecedores.CodEmpresas)");
            sb.AppendLine("                   AND EST1.TipoEstoque = 1), 0.00))");
            // Subtracts quantities on non-cancelled service orders whose status updates available
            // stock, skipping products in group family '09'.
            sb.AppendLine("        - (ISNULL((SELECT ISNULL(SUM(ITN1.QUANTIDADE), 0) AS AFATURAR");
            sb.AppendLine("                   FROM DBO.TAB_ORDENSSERVICOSNEWPRODUTOS AS ITN1");
            sb.AppendLine("                   INNER JOIN DBO.TAB_ORDENSSERVICOSNEW AS OSN1 ON ITN1.CODORDENSSERVICOSNEW = OSN1.COD");
            sb.AppendLine("                   INNER JOIN DBO.TAB_PRODUTOS AS PROD1 ON PROD1.COD = ITN1.CODPRODUTOS");
            sb.AppendLine("                   INNER JOIN DBO.TAB_PRODUTOSGRUPOS GRUP1 ON GRUP1.COD = PROD1.CODPRODUTOSGRUPOS");
            sb.AppendLine("                   WHERE ISNULL(GRUP1.FAMILIA, '') <> '09'");
            sb.AppendLine("                     AND (ITN1.CODPRODUTOS = CTE_ProdutosFornecedores.CodProdutos)");
            sb.AppendLine("                     AND (NOT OSN1.SITUACAO = 'C')");
            sb.AppendLine("                     AND (OSN1.CODORDENSSERVICOSNEWSTATUS IN (SELECT COD");
            sb.AppendLine("                                                               FROM DBO.TAB_ORDENSSERVICOSNEWSTATUS");
            sb.AppendLine("                                                               WHERE ATUALIZAESTOQUEDISPONIVEL = 1))");
            sb.AppendLine("                     AND (OSN1.CODEMPRESAS IN (CTE_ProdutosFornecedores.CodEmpresas))), 0))");
            // Subtracts open pre-sale items with an availability-flagged status.
            sb.AppendLine("        - ISNULL((SELECT ISNULL(SUM(IT1.QUANTIDADE), 0) AS AFATURAR");
            sb.AppendLine("                   FROM TAB_PREVENDAITENS IT1");
            sb.AppendLine("                   INNER JOIN TAB_PREVENDA PV1 ON IT1.CODPREVENDA = PV1.COD");
            sb.AppendLine("                   WHERE IT1.CODPRODUTOS = CTE_ProdutosFornecedores.CodProdutos");
            sb.AppendLine("                     AND PV1.STATUS IN (SELECT COD");
            sb.AppendLine("                                       FROM TAB_PreVendaConfiguradorStatus");
            sb.AppendLine("                                       WHERE Disponivel = 1)");
            // An item company of 0 or NULL falls back to the pre-sale header's company before the
            // match.
            sb.AppendLine("                     AND ISNULL(NULLIF(IT1.CodEmpresas, 0), PV1.CODEMPRESAS) IN (CTE_ProdutosFornecedores.CodEmpresas)");
            sb.AppendLine("                     AND PV1.Situacao = 'N'), 0)");
            // Subtracts (ordered on open sales orders - invoiced net quantity + invoiced returns),
            // all wrapped in one ISNULL; if no order item qualifies, the first SUM is NULL and the
            // whole term becomes 0.
            sb.AppendLine("        - ISNULL(((SELECT SUM(IT1.QUANTIDADE) AS QUANTIDADE");
            sb.AppendLine("                   FROM TAB_PEDIDOSITENS IT1");
            sb.AppendLine("                   INNER JOIN TAB_PEDIDOS PED1 ON PED1.COD = IT1.CODPEDIDOS");
            sb.AppendLine("                   INNER JOIN TAB_PEDIDOSSTATUS ST1 ON ST1.COD = PED1.STATUS");
            sb.AppendLine("                   WHERE IT1.CODPRODUTOS = CTE_ProdutosFornecedores.CodProdutos");
            sb.AppendLine("                     AND PED1.TIPO = 'V'");
            sb.AppendLine("                     AND PED1.SITUACAO = 'N'");
            sb.AppendLine("                     AND ST1.DISPONIVEL = 1");
            sb.AppendLine("                     AND PED1.STATUS <> 2");
            sb.AppendLine("                     AND PED1.CODEMPRESAS IN (CTE_ProdutosFornecedores.CodEmpresas))");
            sb.AppendLine("                 - (SELECT ISNULL(SUM(ISNULL(ITN1.QUANTIDADELIQUIDA, 0)), 0) AS SALDO");
            sb.AppendLine("                    FROM TAB_NOTASITENS ITN1");
            sb.AppendLine("                    INNER JOIN TAB_NOTAS NT1 ON NT1.COD = ITN1.CODNOTAS");
            sb.AppendLine("                    INNER JOIN TAB_PEDIDOS PED1 ON PED1.COD = ITN1.CODPEDIDOS");
            sb.AppendLine("                    INNER JOIN TAB_PEDIDOSSTATUS ST1 ON ST1.COD = PED1.STATUS");
            sb.AppendLine("                    WHERE ITN1.CODPRODUTOS = CTE_ProdutosFornecedores.CodProdutos");
            sb.AppendLine("                      AND PED1.TIPO = 'V'");
            sb.AppendLine("                      AND PED1.SITUACAO = 'N'");
            sb.AppendLine("                      AND ST1.DISPONIVEL = 1");
            sb.AppendLine("                      AND PED1.STATUS <> 2");
            sb.AppendLine("                      AND NT1.SITUACAO = 'N'");
            sb.AppendLine("                      AND PED1.CODEMPRESAS IN (CTE_ProdutosFornecedores.CodEmpresas)))");
            sb.AppendLine("                 + (SELECT ISNULL(SUM(ISNULL(ITN1.QUANTIDADELIQUIDA, 0)), 0) AS SALDO");
            sb.AppendLine("                    FROM TAB_NOTASITENS ITN1");
            sb.AppendLine("                    INNER JOIN TAB_NOTAS NT1 ON NT1.COD = ITN1.CODNOTAS");
            sb.AppendLine("                    INNER JOIN TAB_PEDIDOSITENS ITP1 ON ITP1.COD = ITN1.CODPEDIDOSITENSDEVOLUCAO");
            sb.AppendLine("                    INNER JOIN TAB_PEDIDOS PED1 ON PED1.COD = ITP1.CODPEDIDOS");
            sb.AppendLine("                    INNER JOIN TAB_PEDIDOSSTATUS ST1 ON ST1.COD = PED1.STATUS");
            sb.AppendLine("                    WHERE ITN1.CODPRODUTOS = CTE_ProdutosFornecedores.CodProdutos");
            // Only invoice items linked back to an order item as a return are counted in this
            // added term.
            sb.AppendLine("                      AND ISNULL(ITN1.CODPEDIDOSITENSDEVOLUCAO, 0) > 0");
            sb.AppendLine("                      AND PED1.TIPO = 'V'");
            sb.AppendLine("                      AND PED1.SITUACAO = 'N'");
            sb.AppendLine("                      AND ST1.DISPONIVEL = 1");
            sb.AppendLine("                      AND PED1.STATUS <> 2");
            sb.AppendLine("                      AND NT1.SITUACAO = 'N'");
            sb.AppendLine("                      AND PED1.CODEMPRESAS IN (CTE_ProdutosFornecedores.CodEmpresas)),0)");
            sb.AppendLine("          /* SALDO VENDA ENTREGA FUTURA */");
            // Subtracts the pending future-delivery balance for the same product and company.
            sb.AppendLine("\t\t- ISNULL((");
            sb.AppendLine("\t\t\tSELECT SUM(Quantidade)");
            sb.AppendLine("\t\t\tFROM VIEW_EstoqueDisponivelSaldoVendaEntregaFutura AS v");
            sb.AppendLine("\t\t\tWHERE v.CodProdutos = CTE_ProdutosFornecedores.CodProdutos");
            sb.AppendLine("\t\t\tAND v.CodEmpresas = CTE_ProdutosFornecedores.CodEmpresas");
            sb.AppendLine("\t\t), 0)");
            sb.AppendLine("     AS disponivel");
            sb.AppendLine("     FROM CTE_ProdutosFornecedores");
            sb.AppendLine(")");
            return sb.ToString();
        }
    }
}
