using Evvavex.Util;
using System;
using System.Data;
using System.Linq;
using System.Xml;

namespace Jalritor.Util.Report
{
    public static class DatasetHelper
    {
        /// <summary>
        /// Carrega o Arquivo em Xml criado pela ferramenta ReportViewer na criação dos relatórios e monta as colunas que devem ser passadas para geração dos relatórios
        /// </summary>
        /// <param name="xmlDocument">Arquivo em Xml criado pela ferramenta ReportViewer na criação dos relatórios</param>
        /// <returns>DataSet carregado com as tabelas do relatório</returns>
        /// <example>
        /// XmlDocument xmlDocument = new XmlDocument();
        /// xmlDocument.Load(Server.MapPath("~/Relatorios/RelatorioDespesas.rdlc"));
        /// 
        /// DataSet ds = DatasetHelper.CarregarDataSetRelatorio(xmlDocument);
        /// </example>
        public static DataSet CarregarDataSetRelatorio(XmlDocument xmlDocument)
        {
            DataSet dataSet = new DataSet();
            DataTable dt = new DataTable();
            string dsName = string.Empty;
            string dsNameTable = string.Empty;

            if (xmlDocument.GetElementsByTagName("DataSet").Count > 0)
            {
                foreach (XmlNode itemNode in xmlDocument.GetElementsByTagName("DataSet"))
                {
                    foreach (XmlNode chiNode in itemNode.ChildNodes)
                    {
                        if (chiNode.Name == "Fields")
                        {
                            dsName = string.Empty;
                            if (itemNode.Attributes.GetNamedItem("Name") != null)
                                dsName = itemNode.Attributes.GetNamedItem("Name").Value;
                            else
                            {
                                if (itemNode.Attributes.GetNamedItem("name") != null)
                                    dsName = itemNode.Attributes.GetNamedItem("name").Value;
                            }

                            if (!string.IsNullOrEmpty(dsName))
                            {
                                dt = new DataTable(dsName);

                                foreach (XmlNode campo in chiNode.ChildNodes)
                                {
                                    CriaDataColumnCampoReportViewer(campo, ref dt);
                                }
                                if (dt.Columns.Count > 0)
                                    dataSet.Tables.Add(dt);
                            }
                        }
                    }
                }
            }

            return dataSet;
        }

        /// <summary>
        /// Carrega o Arquivo em Xml criado pela ferramenta ReportViewer na criação dos relatórios e monta as colunas que devem ser passadas para geração dos relatórios
        /// </summary>
        /// <param name="caminhoReportViewer">Caminho físico do arquivo .RDLC</param>
        /// <returns>DataSet carregado com as tabelas do relatório</returns>
        /// <example>
        /// DataSet ds = DatasetHelper.CarregarDataSetRelatorio(Server.MapPath("~/Relatorios") + "/RLG_RelEventoHistorico.rdlc");
        /// </example>
        public static DataSet CarregarDataSetRelatorio(string caminhoReportViewer)
        {
            XmlDocument xmlDocument = new XmlDocument();
            xmlDocument.Load(caminhoReportViewer);

            return CarregarDataSetRelatorio(xmlDocument);
        }

        /// <summary>
        /// Carrega os dados em um DataSet para geração de relatórios através do objeto retornado em DataSet da consulta
        /// </summary>
        /// <param name="dsDadosConsulta">DataSet retornado da consulta no banco de dados</param>
        /// <param name="dsDadosRelatorio">DataSet gerado a partir da execução do método <code>CarregarDataSetRelatorio</code> que retorna todas as Tabelas a serem criadas</param>
        /// <returns>DataSet com todas as tabelas carregadas para geração do relatório</returns>
        /// <example>
        /// string retorno = string.Empty;
        /// retorno = new ptc_painelbll().Consultar(1, model, out XmlTransferencia xmlRetorno);
        ///
        /// DataSet dsDadosConsulta = xmlRetorno.ReportToDataset("XML_CONTEUDO");
        /// DataSet dsDadosRelatorio = ReportHelper.CarregarDataSetRelatorio(this.MapPath("~") + "/RL/RelDespesa.rdlc");
        /// DataSet ds = ReportHelper.CarregarDadosRelatorio(dsDadosConsulta, dsDadosRelatorio);
        ///
        /// rpvRelatorio.ProcessingMode = Microsoft.Reporting.WebForms.ProcessingMode.Local;
        /// rpvRelatorio.LocalReport.DataSources.Clear();
        /// rpvRelatorio.LocalReport.ReportPath = this.MapPath("~") + "/RL/RelDespesa.rdlc";
        ///
        /// Microsoft.Reporting.WebForms.ReportDataSource r;
        /// foreach (DataTable item in ds.Tables)
        /// {
        ///     r = new Microsoft.Reporting.WebForms.ReportDataSource(item.TableName, item);
        ///     rpvRelatorio.LocalReport.DataSources.Add(r);
        /// }
        /// rpvRelatorio.LocalReport.Refresh();
        /// </example>
        public static DataSet CarregarDadosRelatorio(DataSet dsDadosConsulta, DataSet dsDadosRelatorio)
        {
            DataTable dt = new DataTable();
            DataRow dr;
            string stringValue = string.Empty;

            foreach (DataTable dtRelatorio in dsDadosRelatorio.Tables)
            {
                if (dsDadosConsulta.Tables.Contains(dtRelatorio.TableName))
                {
                    dt = dsDadosConsulta.Tables[dsDadosConsulta.Tables.IndexOf(dtRelatorio.TableName)];

                    foreach (DataRow item in dt.Rows)
                    {
                        dr = dtRelatorio.NewRow();
                        foreach (DataColumn coluna in dtRelatorio.Columns)
                        {
                            if (dt.Columns.Contains(coluna.ColumnName))
                                stringValue = Convert.ToString(item.Field<object>(coluna.ColumnName));
                            else
                                stringValue = string.Empty;
                            switch (Type.GetTypeCode(coluna.DataType))
                            {
                                case TypeCode.Boolean:
                                    if (coluna.AllowDBNull)
                                        dr.SetField(coluna.ColumnName, string.IsNullOrEmpty(stringValue) ? (object)DBNull.Value : Evvavex.Util.ConversorHelper.Bool(stringValue));
                                    else
                                        dr.SetField(coluna.ColumnName, Evvavex.Util.ConversorHelper.Bool(stringValue));
                                    break;
                                case TypeCode.Byte:
                                    if (coluna.AllowDBNull)
                                        dr.SetField(coluna.ColumnName, string.IsNullOrEmpty(stringValue) ? (object)DBNull.Value : Evvavex.Util.ConversorHelper.Byte(stringValue));
                                    else
                                        dr.SetField(coluna.ColumnName, Evvavex.Util.ConversorHelper.Byte(stringValue));
                                    break;
                                case TypeCode.Int32:
                                    if (coluna.AllowDBNull)
                                        dr.SetField(coluna.ColumnName, string.IsNullOrEmpty(stringValue) ? (object)DBNull.Value : Evvavex.Util.ConversorHelper.Int(stringValue.ToString()));
                                    else
                                        dr.SetField(coluna.ColumnName, Evvavex.Util.ConversorHelper.Int(stringValue));
                                    break;
                                case TypeCode.Decimal:
                                    if (coluna.AllowDBNull)
                                        dr.SetField(coluna.ColumnName, string.IsNullOrEmpty(stringValue) ? (object)DBNull.Value : Evvavex.Util.ConversorHelper.Decimal(stringValue.ToString()));
                                    else
                                        dr.SetField(coluna.ColumnName, Evvavex.Util.ConversorHelper.Decimal(stringValue));
                                    break;
                                case TypeCode.DateTime:
                                    if (coluna.AllowDBNull)
                                        dr.SetField(coluna.ColumnName, Evvavex.Util.ConversorHelper.DateNull(stringValue.ToString()));
                                    else
                                        dr.SetField(coluna.ColumnName, Evvavex.Util.ConversorHelper.DateNull(stringValue.ToString()) ?? DateTime.MinValue);
                                    break;
                                default:
                                    dr.SetField(coluna.ColumnName, Evvavex.Util.ConversorHelper.String(stringValue));
                                    break;
                            }
                        }
                        dtRelatorio.Rows.Add(dr);
                    }
                }
            }
            return dsDadosRelatorio;
        }

        #region Private

        private static void CriaDataColumnCampoReportViewer(XmlNode campo, ref DataTable dt)
        {
            //cria uma coluna dataColumn e passa o nome do campo para ela, antes preenche todas as infomações para ela e adiciona uma a uma a dt
            string NomeCampo = string.Empty;
            if (campo.Attributes.GetNamedItem("Name") != null)
                NomeCampo = campo.Attributes.GetNamedItem("Name").Value;
            else
            {
                if (campo.Attributes.GetNamedItem("name") != null)
                    NomeCampo = campo.Attributes.GetNamedItem("name").Value;
            }
            bool IsNullable = false;
            Type type = typeof(string);

            foreach (XmlNode opcoes in campo.ChildNodes)
            {//pega opções para saber se o campo aceita nulo
                if (opcoes.Name == "rd:TypeName")
                {
                    IsNullable = opcoes.InnerText.ToLower().Contains("system.nullable");
                    if (opcoes.InnerText.ToLower().Contains("system.string"))
                    {
                        type = typeof(string);
                    }
                    else if (opcoes.InnerText.ToLower().Contains("system.int32"))
                    {
                        type = typeof(int);
                    }
                    else if (opcoes.InnerText.ToLower().Contains("system.decimal"))
                    {
                        type = typeof(decimal);
                    }
                    else if (opcoes.InnerText.ToLower().Contains("system.boolean"))
                    {
                        type = typeof(bool);
                    }
                    else if (opcoes.InnerText.ToLower().Contains("system.datetime"))
                    {
                        type = typeof(DateTime);
                    }
                    else if (opcoes.InnerText.ToLower().Contains("system.byte"))
                    {
                        type = typeof(byte);
                    }
                }
                else if (opcoes.Name == "DataField")
                    NomeCampo = opcoes.InnerText;
            }

            if (type == typeof(string))
                IsNullable = false;
            DataColumn dataColumn = new DataColumn(NomeCampo, type);
            dataColumn.AllowDBNull = IsNullable;
            if (!string.IsNullOrEmpty(NomeCampo))
                dt.Columns.Add(dataColumn);
        }

        #endregion
    }
}
