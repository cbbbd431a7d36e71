/*
 * Builds and runs a report query over ICMS rules, then turns the resulting table into a
 * semicolon-separated CSV that the browser downloads. MontaDtRegrasICMS gets the SQL text from
 * SQLExportaRegrasICMS and runs it through the data context. ExportaCSVRegrasICMS takes that
 * DataTable and pushes it to the page as a script inside an UpdatePanel. The query flattens each
 * rule's linked companies, operation natures, clients, NCMs, CESTs and fiscal categories into ' |
 * '-separated text, and turns coded fields into readable labels. Each filter adds an AND condition
 * only when its value differs from its "no filter" value.
 */
using System;
using System.Data;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Web.UI;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasICMS
{
    public class ExportaRegrasICMS
    {
        /// <summary>
        /// Context used by every query, either supplied by the caller or created in the
        /// constructor.
        /// </summary>
        private DataBaseEntities _db;
        /// <summary>
        /// Passing an existing context lets the caller run this class on its own context; with null
        /// a new DataBaseEntities is created here.
        /// </summary>
        public ExportaRegrasICMS(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }


        /// <summary>
        /// Builds the SQL from the filters and passes it to GerarTabela with the table name "tab".
        /// </summary>
        public DataTable MontaDtRegrasICMS(FiltrosExportaRegrasICMS filtros)
        {
            var sql = SQLExportaRegrasICMS(filtros);

            return _db.GerarTabela(sql, "tab");
        }

        /// <summary>
        /// Turns a string into a SQL literal: null becomes '' and each single quote is doubled, so
        /// O'Neil becomes 'O''Neil'.
        /// </summary>
        private static string ValorSql(string valor)
        {
            return "'" + (valor ?? string.Empty).Replace("'", "''") + "'";
        }

        /// <summary>
        /// Returns the SQL text without running it, one row per rule ordered by rule code; filtros
        /// must not be null because its members are read directly.
        /// </summary>
        public string SQLExportaRegrasICMS(FiltrosExportaRegrasICMS filtros)
        {
            var StrSQL = new StringBuilder();

            StrSQL.Clear();
            StrSQL.AppendLine(@"SELECT");
            StrSQL.AppendLine(@"    rc.Cod,");
            StrSQL.AppendLine(@"    isnull(rc.Descricao, '') as Descricao,");
            // FOR XML PATH('') concatenates one ' | code - description' piece per linked company
            // into a single string, and STUFF then deletes the character at position 2. For
            // companies 1 A and 2 B, ' | 1 - A | 2 - B' becomes '  1 - A | 2 - B'. The outer
            // isnull turns a rule with no links into ''. The other list columns below repeat this
            // pattern.
            StrSQL.AppendLine(@"    isnull((STUFF((Select ' | ' + convert(varchar, emp.Cod) + ' - ' +  emp.Descricao ");
            StrSQL.AppendLine(@"                   From TAB_RegrasICMSEmpresas rcemp ");
            StrSQL.AppendLine(@"                   Inner Join TAB_Empresas emp on emp.Cod = rcemp.CodEmpresas ");
            StrSQL.AppendLine(@"                   Where rcemp.CodRegrasICMS = rc.Cod ");
            StrSQL.AppendLine(@"                   FOR XML PATH('')), 2, 1, '') ");
            StrSQL.AppendLine(@"           ),'') as Empresas,");
            StrSQL.AppendLine(@"    isnull((STUFF((Select ' | ' + convert(varchar, nat.Cod) + ' - ' +  nat.Descricao ");
            StrSQL.AppendLine(@"                   From TAB_RegrasICMSNaturezaOperacao rcnat ");
            StrSQL.AppendLine(@"                   Inner Join TAB_NaturezaOperacao nat on nat.Cod = rcnat.CodNaturezaOperacao ");
            StrSQL.AppendLine(@"                   Where rcnat.CodRegrasICMS = rc.Cod ");
            StrSQL.AppendLine(@"                   FOR XML PATH('')), 2, 1, '') ");
            StrSQL.AppendLine(@"           ),'') as Naturezas,");
            StrSQL.AppendLine(@"    isnull((STUFF((Select ' | ' + convert(varchar, cli.Cod) + ' - ' +  cli.Descricao ");
            StrSQL.AppendLine(@"                   From TAB_RegrasICMSClientes rcli ");
            StrSQL.AppendLine(@"                   Inner Join TAB_Clientes cli on cli.Cod = rcli.CodClientes ");
            StrSQL.AppendLine(@"                   Where rcli.CodRegrasICMS = rc.Cod ");
            StrSQL.AppendLine(@"                   FOR XML PATH('')), 2, 1, '') ");
            StrSQL.AppendLine(@"           ),'') as Clientes,");
            // The LEFT JOIN keeps rules without a product, and for them Produto comes out as ''.
            StrSQL.AppendLine(@"     isnull(convert(varchar, prod.cod) + ' - ' + prod.Descricao, '') as Produto,");
            // A CASE without ELSE yields NULL for any code other than those listed; the same holds
            // for Regime and ContribuinteICMS below.
            StrSQL.AppendLine(@"     Case rc.InscricaoEstadual");
            StrSQL.AppendLine(@"         When 2 Then 'Ambos'");
            StrSQL.AppendLine(@"         When 1 Then 'Com IE'");
            StrSQL.AppendLine(@"         When 0 Then 'Sem IE'");
            StrSQL.AppendLine(@"     End InscricaoEstadual,");
            StrSQL.AppendLine(@"    isnull(rc.CodClientesAtividadeFiscal,'') as CodClientesAtividadeFiscal,");
            // Region codes I, R1 and R2 get labels, any other value is shown as stored, and NULL
            // is shown as ''.
            StrSQL.AppendLine(@"    Case rc.regiao");
            StrSQL.AppendLine(@"	     When 'I' Then 'Interno'");
            StrSQL.AppendLine(@"	     When 'R1' Then 'Sul/Sudeste'");
            StrSQL.AppendLine(@"	     When 'R2' Then 'Norte/Nordeste'");
            StrSQL.AppendLine(@"	     Else isnull(rc.Regiao, '')");
            StrSQL.AppendLine(@"    End UF,");

            StrSQL.AppendLine(@"    Case rc.CodRegime");
            StrSQL.AppendLine(@"	     When 0 Then 'Ambos'");
            StrSQL.AppendLine(@"	     When 1 Then 'Simples Nacional'");
            StrSQL.AppendLine(@"	     When 2 Then 'Lucro Presumido'");
            StrSQL.AppendLine(@"	     When 3 Then 'Lucro Real'");
            StrSQL.AppendLine(@"	     When 4 Then 'MEI'");
            StrSQL.AppendLine(@"    End Regime,");

            // A NULL TipoPessoa counts as 0 and shows 'Física'; every value other than 0 and 1
            // shows 'Ambas'.
            StrSQL.AppendLine(@"    Case isnull(rc.TipoPessoa,0)");
            StrSQL.AppendLine(@"	     When 0 Then 'Física'");
            StrSQL.AppendLine(@"	     When 1 Then 'Jurídica'");
            StrSQL.AppendLine(@"         Else 'Ambas'");
            StrSQL.AppendLine(@"    End TipoPessoa,");

            StrSQL.AppendLine(@"    isnull(rc.MVA,'') as MVA,");
            StrSQL.AppendLine(@"    isnull(rc.Aliquota,'') as Aliquota,");
            StrSQL.AppendLine(@"    isnull(rc.AliquotaST, '') as AliquotaST,");
            StrSQL.AppendLine(@"    isnull(rc.Base,'') as Base,");
            StrSQL.AppendLine(@"    isnull(rc.CST,'') as CST,");
            // The NCM and CEST lists both read from TAB_RegrasICMSNCM, one column each.
            StrSQL.AppendLine(@"    isnull((STUFF((Select ' | ' + rNcm.NCM ");
            StrSQL.AppendLine(@"                   From TAB_RegrasICMSNCM rNcm ");
            StrSQL.AppendLine(@"                   Where rNcm.CodRegrasICMS = rc.Cod ");
            StrSQL.AppendLine(@"        FOR XML PATH('')), 2, 1, '')");
            StrSQL.AppendLine(@"     ),'') as NCM,");
            StrSQL.AppendLine(@"    isnull((STUFF((Select ' | ' + rCest.CEST From TAB_RegrasICMSNCM rCest ");
            StrSQL.AppendLine(@"        Where rCest.CodRegrasICMS = rc.Cod ");
            StrSQL.AppendLine(@"        FOR XML PATH('')), 2, 1, '')");
            StrSQL.AppendLine(@"     ),'') as CEST,");
            StrSQL.AppendLine(@"    isnull(rc.CFOP,'') as CFOP,");
            // Code 99 is labelled 'Ambos'; any other code is shown as its number in text.
            StrSQL.AppendLine(@"    Case rc.Origem");
            StrSQL.AppendLine(@"        When 99 Then 'Ambos'");
            StrSQL.AppendLine(@"        Else convert(varchar, rc.Origem)");
            StrSQL.AppendLine(@"    End Origem,");
            StrSQL.AppendLine(@"    rc.NaoCalcularIPI,");
            StrSQL.AppendLine(@"    rc.IncluirIPIBaseICMS,");
            StrSQL.AppendLine(@"    rc.NaoSubtrairICMSProprioDaST,");
            StrSQL.AppendLine(@"    rc.Mensagem,");
            StrSQL.AppendLine(@"    isnull((STUFF((Select ' | ' + prodCat.Descricao ");
            StrSQL.AppendLine(@"                   From TAB_RegrasICMSProdutosCategoriaFiscal rpcf ");
            StrSQL.AppendLine(@"                   Inner Join TAB_ProdutosCategoriaFiscal prodCat on prodCat.Cod = rpcf.CodProdutosCategoriaFiscal ");
            StrSQL.AppendLine(@"                   Where rpcf.CodRegrasICMS = rc.Cod ");
            StrSQL.AppendLine(@"                   FOR XML PATH('')), 2, 1, '') ");
            StrSQL.AppendLine(@"           ),'') as Categoria_Fiscal_Produto,");
            StrSQL.AppendLine(@"    Case rc.ContribuinteICMS");
            StrSQL.AppendLine(@"    	When 0 Then 'Não Contribuinte do ICMS'");
            StrSQL.AppendLine(@"    	When 1 Then 'Contribuinte do ICMS'");
            StrSQL.AppendLine(@"    	When 2 Then 'Ambos'");
            StrSQL.AppendLine(@"    End ContribuinteICMS,");
            StrSQL.AppendLine(@"    rc.CFOPDestino,");
            StrSQL.AppendLine(@"    rc.CSOSN,");
            StrSQL.AppendLine(@"    rc.AliquotaICMDiferido,");
            StrSQL.AppendLine(@"    isnull(rc.NomeArquivo,'') as NomeArquivo,");
            StrSQL.AppendLine(@"    rc.NaoConsiderarMVaST,");
            StrSQL.AppendLine(@"    rc.BaseST,");
            StrSQL.AppendLine(@"    rc.SubtrairICMdaSTreduzindoBaseST,");
            StrSQL.AppendLine(@"    rc.Ativo,");
            StrSQL.AppendLine(@"    rc.PercentualCargaTributariaMedia,");
            StrSQL.AppendLine(@"    rc.CodigoBeneficioFiscal,");
            StrSQL.AppendLine(@"    isnull(rc.CodigoMotivoDesoneracaoICMS,'') as CodigoMotivoDesoneracaoICMS,");
            StrSQL.AppendLine(@" rc.DesconsiderarIcmsDesoneradoTotalNF,");
            StrSQL.AppendLine(@" rc.AliquotaFCPICMS,");
            StrSQL.AppendLine(@" rc.CodigoDestinoOperacao,");
            StrSQL.AppendLine(@" rc.CalcularValorFCPBaseCheia,");
            StrSQL.AppendLine(@" rc.PrecoAbaixoPauta,");
            StrSQL.AppendLine(@" rc.AliquotaBeneficioFiscal,");
            StrSQL.AppendLine(@" rc.TipoCalculoDIFAL,");
            StrSQL.AppendLine(@" rc.NaoCalcularDIFAL,");
            StrSQL.AppendLine(@" rc.FormatoCalculoBaseICMSIPI,");
            StrSQL.AppendLine(@" rc.BaseCalculoDIFAL,");
            StrSQL.AppendLine(@" rc.NaoAplicarCalculoSTNormativa39,");
            StrSQL.AppendLine(@" isnull(rc.CodMensagensDocumentos,'') as CodMensagensDocumentos,");
            StrSQL.AppendLine(@" rc.NaoIncluirValorFreteBaseICMS,");
            StrSQL.AppendLine(@" isnull(rc.NCMDefinido,'') as NCMDefinido,");
            StrSQL.AppendLine(@" rc.NaoIncluirValorFreteBaseIPI,");
            StrSQL.AppendLine(@" rc.CSTIPI,");
            StrSQL.AppendLine(@" rc.CodigoEnquadramentoIPI");
            StrSQL.AppendLine(@"FROM TAB_RegrasICMS rc");
            StrSQL.AppendLine(@"LEFT JOIN TAB_Produtos prod ON prod.Cod = rc.CodProdutos");
            // 1=1 lets every optional filter below start with AND, whichever of them are present.
            StrSQL.AppendLine(@"WHERE 1=1 ");

            // A blank CFOP or "0" means no CFOP filter.
            if (!string.IsNullOrWhiteSpace(filtros.CFOP) && filtros.CFOP != "0")
            {
                StrSQL.AppendLine(@" AND rc.CFOP = " + ValorSql(filtros.CFOP));
            }

            // Code 2 means both, so only other codes restrict the rows; the integer is written
            // into the SQL as is.
            if (filtros.CodInscricaoEstadual != 2) // Ambos
            {
                StrSQL.AppendLine($@" AND rc.InscricaoEstadual = {filtros.CodInscricaoEstadual}");
            }

            // Blank or "-1" means any person type; any other value is compared as a quoted
            // literal.
            if (!string.IsNullOrWhiteSpace(filtros.TipoPessoa) && filtros.TipoPessoa != "-1")
            {
                StrSQL.AppendLine(@" AND rc.TipoPessoa = " + ValorSql(filtros.TipoPessoa));
            }

            // Blank or "-1" skips the regime filter.
            if (!string.IsNullOrWhiteSpace(filtros.Regime) && filtros.Regime != "-1")
            {
                StrSQL.AppendLine(@" AND rc.CodRegime = " + ValorSql(filtros.Regime));
            }

            // Both blank and "0" skip the activity filter.
            if (!string.IsNullOrWhiteSpace(filtros.TipoAtividade) && filtros.TipoAtividade != "0")
            {
                StrSQL.AppendLine(@" AND rc.CodClientesAtividadeFiscal = " + ValorSql(filtros.TipoAtividade));
            }

            // ?.Count > 0 is false for a null list, so null and empty lists both skip the filter.
            // Each region becomes a quoted literal, so [R1, I] gives IN ('R1','I').
            if (filtros.UF?.Count > 0)
            {
                StrSQL.AppendLine(@" AND rc.Regiao IN (" + string.Join(",", filtros.UF.Select(x => ValorSql(x))) + ") ");
            }

            // A product code of zero or less means no product filter.
            if (filtros.CodProdutos > 0)
            {
                StrSQL.AppendLine($@" AND rc.CodProdutos = {filtros.CodProdutos}");
            }

            // Any non-blank Situacao is compared with Ativo as a quoted literal.
            if (!string.IsNullOrWhiteSpace(filtros.Situacao))
            {
                StrSQL.AppendLine(@" AND rc.Ativo = " + ValorSql(filtros.Situacao));
            }

            // Each list filter adds its own EXISTS. A rule must therefore link to at least one
            // selected item of every list given: lists combine with AND, items within one list
            // with OR.
            if (filtros.CodEmpresas?.Count > 0)
            {
                StrSQL.AppendLine(@" AND EXISTS ( ");
                StrSQL.AppendLine(@"               SELECT 1 ");
                StrSQL.AppendLine(@"               FROM TAB_RegrasICMSEmpresas remp ");
                StrSQL.AppendLine(@"               WHERE remp.CodRegrasICMS = rc.Cod ");
                // Numeric codes are joined without quotes, so [3, 7] gives IN (3,7).
                StrSQL.AppendLine(@"                AND remp.CodEmpresas IN (" + string.Join(",", filtros.CodEmpresas) + ") ");
                StrSQL.AppendLine(@"            ) ");
            }

            if (filtros.CodNaturezaOperacao?.Count > 0)
            {
                StrSQL.AppendLine(@" AND EXISTS ( ");
                StrSQL.AppendLine(@"               SELECT 1 ");
                StrSQL.AppendLine(@"               FROM TAB_RegrasICMSNaturezaOperacao rnat ");
                StrSQL.AppendLine(@"               WHERE rnat.CodRegrasICMS = rc.Cod ");
                StrSQL.AppendLine(@"                AND rnat.CodNaturezaOperacao IN (" + string.Join(",", filtros.CodNaturezaOperacao) + ") ");
                StrSQL.AppendLine(@"            ) ");
            }

            if (filtros.NCMs?.Count > 0)
            {
                StrSQL.AppendLine(@" AND EXISTS ( ");
                StrSQL.AppendLine(@"               SELECT 1 ");
                StrSQL.AppendLine(@"               FROM TAB_RegrasICMSNCM rNcm ");
                StrSQL.AppendLine(@"               WHERE rNcm.CodRegrasICMS = rc.Cod ");
                // String lists go through ValorSql, so each NCM is quoted.
                StrSQL.AppendLine(@"                AND rNcm.NCM IN (" + string.Join(",", filtros.NCMs.Select(x => ValorSql(x))) + ") ");
                StrSQL.AppendLine(@"            ) ");
            }

            if (filtros.CESTs?.Count > 0)
            {
                StrSQL.AppendLine(@" AND EXISTS ( ");
                StrSQL.AppendLine(@"               SELECT 1 ");
                StrSQL.AppendLine(@"               FROM TAB_RegrasICMSNCM rCest ");
                StrSQL.AppendLine(@"               WHERE rCest.CodRegrasICMS = rc.Cod ");
                StrSQL.AppendLine(@"                AND rCest.CEST IN (" + string.Join(",", filtros.CESTs.Select(x => ValorSql(x))) + ") ");
                StrSQL.AppendLine(@"            ) ");
            }

            if (filtros.CodProdutosCategoriasFiscais?.Count > 0)
            {
                StrSQL.AppendLine(@" AND EXISTS ( ");
                StrSQL.AppendLine(@"               SELECT 1 ");
                StrSQL.AppendLine(@"               FROM TAB_RegrasICMSProdutosCategoriaFiscal rpcf ");
                StrSQL.AppendLine(@"               WHERE rpcf.CodRegrasICMS = rc.Cod ");
                StrSQL.AppendLine(@"                AND rpcf.CodProdutosCategoriaFiscal IN (" + string.Join(",", filtros.CodProdutosCategoriasFiscais) + ") ");
                StrSQL.AppendLine(@"            ) ");
            }

            if (filtros.CodClientes?.Count > 0)
            {
                StrSQL.AppendLine(@" AND EXISTS ( ");
                StrSQL.AppendLine(@"               SELECT 1 ");
                StrSQL.AppendLine(@"               FROM TAB_RegrasICMSClientes rcli ");
                StrSQL.AppendLine(@"               WHERE rcli.CodRegrasICMS = rc.Cod ");
                StrSQL.AppendLine(@"                AND rcli.CodClientes IN (" + string.Join(",", filtros.CodClientes) + ") ");
                StrSQL.AppendLine(@"            ) ");
            }

            StrSQL.AppendLine(@"ORDER BY rc.Cod");

            return StrSQL.ToString();
        }

        /// <summary>
        /// Writes dt as CSV with ';' after every value, header row first, and starts a download in
        /// the browser through a script run in upp. Both dt and upp must be non-null.
        /// </summary>
        public void ExportaCSVRegrasICMS(DataTable dt, UpdatePanel upp)
        {
            StringBuilder sb = new StringBuilder();

            foreach (DataColumn column in dt.Columns)
            {
                // Column names are written as they are, without the quoting applied to values
                // below.
                sb.Append(column.ColumnName + ";");
            }
            // The header ends with an explicit CRLF, while data rows end with AppendLine, that is
            // Environment.NewLine.
            sb.Append("\r\n");

            foreach (DataRow row in dt.Rows)
            {
                foreach (DataColumn column in dt.Columns)
                {
                    // Line breaks and tabs are stripped so each record stays on one line; a DBNull
                    // value prints as ''.
                    var valor = Regex.Replace(row[column].ToString(), @"\n|\t|\r", "");
                    // Values holding ';' or '"' are wrapped in quotes with inner quotes doubled,
                    // so a"b;c becomes "a""b;c".
                    if (valor.Contains(";") || valor.Contains("\""))
                        valor = "\"" + valor.Replace("\"", "\"\"") + "\"";
                    sb.Append(valor + ";");
                }

                sb.AppendLine();
            }

            // Encoding.UTF8 makes the writer emit a byte-order mark before the text.
            using (var msFile = new System.IO.MemoryStream())
            using (var writer = new System.IO.StreamWriter(msFile, Encoding.UTF8))
            {
                writer.Write(sb.ToString());
                // Flush must come before ToArray, or buffered characters would not yet be in the
                // stream.
                writer.Flush();

                var b = msFile.ToArray();
                var csvBase64 = Convert.ToBase64String(b);
                // The file travels as a base64 data URI. Its characters (letters, digits, +, / and
                // =) cannot break the single-quoted JavaScript string below.
                var csv = "data:text/csv;base64," + csvBase64;

                string script = "var link = document.createElement('a');";
                script = script + "link.href = '" + csv + "';";
                // The download name is Regras_De_ICMS_ plus the current hour and minute, with no
                // extension added here.
                script += $"link.setAttribute('download', 'Regras_De_ICMS_{DateTime.Now:HH:mm}');";
                script += "link.click();";

                // The script is registered through the UpdatePanel, and Update() forces the panel
                // to refresh in this postback.
                JavaScriptHelper.ExecutaScript(script, upp);
                upp.Update();
            }
        }

    }
}
