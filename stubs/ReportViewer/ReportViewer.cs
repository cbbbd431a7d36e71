// Plain stand-in for Microsoft.Reporting.WebForms (the WebForms ReportViewer, which no registry
// serves). It keeps what the code hands it (the report definition, its data sources and
// parameters, the subreports, which it hands their parameters as the definition sets them) and renders them plainly: the report's name, its parameters and
// each data source as a table, as a simple PDF for "PDF", as plain lines of text for "TEXT" and as HTML for every other format. It
// does not lay out the RDLC definition.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml.Linq;
using System.Web.UI.WebControls;

namespace Microsoft.Reporting.WebForms
{
    public enum ProcessingMode { Local, Remote }

    public enum Severity { Warning, Error }

    /// <summary>
    /// Nothing is drawn in this stub: the toolbar switches and ProcessingMode are only kept,
    /// whereas the real control writes the report and its toolbar into the page.
    /// </summary>
    public class ReportViewer : WebControl
    {
        public ReportViewer()
        {
            LocalReport = new LocalReport();
        }

        public LocalReport LocalReport { get; private set; }
        public ProcessingMode ProcessingMode { get; set; }
        public bool ShowRefreshButton { get; set; }
        public bool ShowZoomControl { get; set; }
        public bool ShowPageNavigationControls { get; set; }
    }

    public class ReportDataSource
    {
        public ReportDataSource() { }

        public ReportDataSource(string name) { Name = name; }

        public ReportDataSource(string name, object dataSourceValue)
        {
            Name = name;
            Value = dataSourceValue;
        }

        public ReportDataSource(string name, DataTable dataSourceValue) : this(name, (object)dataSourceValue) { }

        public ReportDataSource(string name, IEnumerable dataSourceValue) : this(name, (object)dataSourceValue) { }

        public string Name { get; set; }
        public object Value { get; set; }
    }

    public class ReportDataSourceCollection : Collection<ReportDataSource>
    {
        public ReportDataSource this[string name]
        {
            get { return this.FirstOrDefault(d => d.Name == name); }
        }
    }

    public class ReportParameter
    {
        public ReportParameter() { Values = new StringCollection(); }

        public ReportParameter(string name) : this() { Name = name; }

        public ReportParameter(string name, string value) : this(name) { Values.Add(value); }

        public ReportParameter(string name, string[] values) : this(name) { Values.AddRange(values); }

        public string Name { get; set; }
        public StringCollection Values { get; private set; }
    }

    public class ReportParameterCollection : Collection<ReportParameter>
    {
        public ReportParameter this[string name]
        {
            get { return this.FirstOrDefault(p => p.Name == name); }
        }
    }

    public class Warning
    {
        public Warning(string message, Severity severity)
        {
            Message = message;
            Severity = severity;
        }

        public string Message { get; private set; }
        public Severity Severity { get; private set; }
    }

    public delegate void SubreportProcessingEventHandler(object sender, SubreportProcessingEventArgs e);

    public class SubreportProcessingEventArgs : EventArgs
    {
        public SubreportProcessingEventArgs(string reportPath, ReportParameterCollection parameters)
        {
            ReportPath = reportPath;
            Parameters = parameters;
            DataSources = new ReportDataSourceCollection();
        }

        public string ReportPath { get; private set; }
        public ReportParameterCollection Parameters { get; private set; }
        public ReportDataSourceCollection DataSources { get; private set; }
    }

    /// <summary>
    /// What every report has, whatever renders it.
    /// </summary>
    public abstract class Report
    {
        public string DisplayName { get; set; }
    }

    public class LocalReport : Report
    {
        private byte[] definicao;
        private readonly Dictionary<string, byte[]> subrelatorios = new Dictionary<string, byte[]>();
        private readonly ReportParameterCollection parametros = new ReportParameterCollection();
        // The data each subreport got, for the subreports nested in it.
        private readonly Dictionary<string, ReportDataSourceCollection> fontesSubrelatorios = new Dictionary<string, ReportDataSourceCollection>();

        public LocalReport()
        {
            DataSources = new ReportDataSourceCollection();
        }

        /// <summary>
        /// Only the file name of this path is used, as the title when DisplayName is empty; the
        /// file itself is never read, whereas the real LocalReport loads its definition from it.
        /// </summary>
        public string ReportPath { get; set; }
        /// <summary>
        /// No image is ever rendered here, so this flag has no effect.
        /// </summary>
        public bool EnableExternalImages { get; set; }
        public ReportDataSourceCollection DataSources { get; private set; }

        public event SubreportProcessingEventHandler SubreportProcessing;

        public void LoadReportDefinition(Stream report)
        {
            using (var ms = new MemoryStream())
            {
                report.CopyTo(ms);
                definicao = ms.ToArray();
            }
        }

        public void LoadReportDefinition(TextReader report)
        {
            definicao = Encoding.UTF8.GetBytes(report.ReadToEnd());
        }

        public void LoadSubreportDefinition(string reportName, Stream report)
        {
            using (var ms = new MemoryStream())
            {
                report.CopyTo(ms);
                subrelatorios[reportName] = ms.ToArray();
            }
        }

        /// <summary>
        /// A parameter set again replaces the earlier one of the same name.
        /// </summary>
        public void SetParameters(IEnumerable<ReportParameter> parameters)
        {
            // Any name is accepted here, whereas the real LocalReport refuses a parameter that its
            // definition does not declare.
            foreach (var parametro in parameters)
            {
                var anterior = parametros[parametro.Name];
                if (anterior != null) parametros.Remove(anterior);
                parametros.Add(parametro);
            }
        }

        public void SetParameters(ReportParameter parameter)
        {
            SetParameters(new[] { parameter });
        }

        /// <summary>
        /// Does nothing in this stub, whereas in the real control it makes the viewer process the
        /// report again; Render here reads DataSources afresh on each call anyway.
        /// </summary>
        public void Refresh()
        {
        }

        public byte[] Render(string format)
        {
            string mimeType, encoding, fileNameExtension;
            string[] streams;
            Warning[] warnings;
            return Render(format, null, out mimeType, out encoding, out fileNameExtension, out streams, out warnings);
        }

        /// <summary>
        /// Renders the report plainly (see the file's header). Each loaded subreport is asked for its
        /// data through SubreportProcessing, as the real viewer does, and listed after the main
        /// report's data.
        /// </summary>
        public byte[] Render(string format, string deviceInfo, out string mimeType, out string encoding, out string fileNameExtension,
            out string[] streams, out Warning[] warnings)
        {
            // deviceInfo is ignored, whereas the real renderer takes page size, margins and other
            // output settings from it; warnings and streams always come back empty and encoding
            // null.
            if (definicao == null && string.IsNullOrEmpty(ReportPath))
                throw new InvalidOperationException("The report definition for report 'Report' has not been specified");

            var secoes = new List<KeyValuePair<string, object>>();
            foreach (var fonte in DataSources) secoes.Add(new KeyValuePair<string, object>(fonte.Name, fonte.Value));
            fontesSubrelatorios.Clear();
            foreach (var subrelatorio in subrelatorios)
            {
                fontesSubrelatorios[subrelatorio.Key] = new ReportDataSourceCollection();
                foreach (var parametrosSubrelatorio in ParametrosDosSubrelatorios(subrelatorio.Key, subrelatorio.Value))
                {
                    var args = new SubreportProcessingEventArgs(subrelatorio.Key, parametrosSubrelatorio);
                    // With no handler attached, the subreport simply lists no data here, whereas
                    // the real viewer shows an error in place of the subreport.
                    SubreportProcessing?.Invoke(this, args);
                    foreach (var fonte in args.DataSources) secoes.Add(new KeyValuePair<string, object>(subrelatorio.Key + " / " + fonte.Name, fonte.Value));
                    foreach (var fonte in args.DataSources) fontesSubrelatorios[subrelatorio.Key].Add(fonte);
                }
            }

            string titulo = !string.IsNullOrEmpty(DisplayName) ? DisplayName
                : !string.IsNullOrEmpty(ReportPath) ? Path.GetFileNameWithoutExtension(ReportPath) : "Report";

            streams = new string[0];
            warnings = new Warning[0];
            encoding = null;

            // A request for Excel, Word or Image output, which the real renderer produces, gets
            // HTML here, with mimeType text/html and extension html.
            if (string.Equals(format, "PDF", StringComparison.OrdinalIgnoreCase))
            {
                mimeType = "application/pdf";
                fileNameExtension = "pdf";
                return PdfSimples.Gerar(Linhas(titulo, secoes));
            }

            if (string.Equals(format, "TEXT", StringComparison.OrdinalIgnoreCase))
            {
                mimeType = "text/plain";
                fileNameExtension = "txt";
                return Encoding.UTF8.GetBytes(string.Join("\n", Linhas(titulo, secoes)));
            }

            mimeType = "text/html";
            fileNameExtension = "html";
            return Encoding.UTF8.GetBytes(Html(titulo, secoes));
        }

        /// <summary>
        /// The parameters of each instance of a subreport, one instance per row of the data the
        /// main report places it in, as the real viewer hands them on. A Subreport item of the main
        /// definition that names the subreport gives them: each Parameter's value is a field of the
        /// row (=Fields!Name.Value), a parameter of the main report (=Parameters!Name.Value) or
        /// plain text. Where the main definition holds no such item (a plain definition), each row
        /// hands on its fields that the subreport's definition declares as parameters or, declaring
        /// none, as fields of its data sets, beside the main report's own parameters.
        /// </summary>
        private IEnumerable<ReportParameterCollection> ParametrosDosSubrelatorios(string nome, byte[] definicaoSubrelatorio)
        {
            XElement item = null;
            var fontes = DataSources;
            var principal = Definicao(definicao);
            if (principal != null)
                item = principal.Descendants().FirstOrDefault(e => e.Name.LocalName == "Subreport"
                    && (string)Filho(e, "ReportName") == nome);
            // A subreport nested in another one (rendered before it) gets an instance per row of
            // that one's data.
            foreach (var pai in fontesSubrelatorios.Where(f => item == null && f.Key != nome))
            {
                item = Definicao(subrelatorios[pai.Key])?.Descendants().FirstOrDefault(e => e.Name.LocalName == "Subreport"
                    && (string)Filho(e, "ReportName") == nome);
                if (item != null) fontes = pai.Value;
            }

            if (item != null)
            {
                var conjunto = item.Ancestors().Select(e => (string)Filho(e, "DataSetName")).FirstOrDefault(n => n != null);
                var fonte = (conjunto != null ? fontes[conjunto] : null) ?? fontes.FirstOrDefault();
                var declarados = (Filho(item, "Parameters")?.Elements() ?? Enumerable.Empty<XElement>())
                    .Where(e => e.Name.LocalName == "Parameter").ToList();
                foreach (var registro in Registros(fonte))
                {
                    var colecao = new ReportParameterCollection();
                    foreach (var declarado in declarados)
                        colecao.Add(new ReportParameter((string)declarado.Attribute("Name"), Avaliar((string)Filho(declarado, "Value"), registro)));
                    yield return colecao;
                }
                yield break;
            }

            var nomes = new HashSet<string>();
            var sub = Definicao(definicaoSubrelatorio);
            if (sub != null)
            {
                foreach (var p in sub.Descendants().Where(e => e.Name.LocalName == "ReportParameter")) nomes.Add((string)p.Attribute("Name"));
                if (nomes.Count == 0)
                    foreach (var f in sub.Descendants().Where(e => e.Name.LocalName == "Field")) nomes.Add((string)f.Attribute("Name"));
            }
            foreach (var registro in Registros(DataSources.FirstOrDefault()))
            {
                var colecao = new ReportParameterCollection();
                foreach (var parametro in parametros) colecao.Add(parametro);
                foreach (var campo in nomes)
                {
                    object valor;
                    if (colecao[campo] == null && Campo(registro, campo, out valor))
                        colecao.Add(new ReportParameter(campo, Convert.ToString(valor, CultureInfo.CurrentCulture)));
                }
                yield return colecao;
            }
        }

        private static XElement Definicao(byte[] bytes)
        {
            if (bytes == null) return null;
            try
            {
                using (var ms = new MemoryStream(bytes)) return XDocument.Load(ms).Root;
            }
            catch (System.Xml.XmlException)
            {
                return null;
            }
        }

        private static XElement Filho(XElement elemento, string nome)
        {
            return elemento.Elements().FirstOrDefault(e => e.Name.LocalName == nome);
        }

        /// <summary>
        /// The rows of a data source; a report without data still shows its subreports once.
        /// </summary>
        private static List<object> Registros(ReportDataSource fonte)
        {
            var registros = new List<object>();
            var tabela = fonte?.Value as DataTable;
            if (tabela != null)
                registros.AddRange(tabela.Rows.Cast<object>());
            else if (fonte?.Value is IEnumerable)
                registros.AddRange(((IEnumerable)fonte.Value).Cast<object>().Where(r => r != null));
            if (registros.Count == 0) registros.Add(null);
            return registros;
        }

        private static bool Campo(object registro, string nome, out object valor)
        {
            valor = null;
            var linha = registro as DataRow;
            if (linha != null)
            {
                if (!linha.Table.Columns.Contains(nome)) return false;
                valor = linha[nome];
                return true;
            }
            var propriedade = registro == null ? null : TypeDescriptor.GetProperties(registro).Find(nome, false);
            if (propriedade == null) return false;
            valor = propriedade.GetValue(registro);
            return true;
        }

        private string Avaliar(string expressao, object registro)
        {
            var texto = (expressao ?? string.Empty).Trim();
            var campo = Regex.Match(texto, @"^=\s*Fields!(\w+)\.Value\s*$");
            object valor;
            if (campo.Success)
                return Campo(registro, campo.Groups[1].Value, out valor) ? Convert.ToString(valor, CultureInfo.CurrentCulture) : null;
            var parametro = Regex.Match(texto, @"^=\s*Parameters!(\w+)\.Value\s*$");
            if (parametro.Success)
                return parametros[parametro.Groups[1].Value]?.Values.Cast<string>().FirstOrDefault();
            return texto;
        }

        private IEnumerable<string> Linhas(string titulo, List<KeyValuePair<string, object>> secoes)
        {
            yield return titulo;
            foreach (var parametro in parametros)
                yield return string.Format("{0}: {1}", parametro.Name, string.Join(", ", parametro.Values.Cast<string>()));
            foreach (var secao in secoes)
            {
                yield return string.Empty;
                yield return secao.Key;
                var tabela = Tabela(secao.Value);
                yield return string.Join(" | ", tabela.Item1);
                foreach (var linha in tabela.Item2) yield return string.Join(" | ", linha);
            }
        }

        private string Html(string titulo, List<KeyValuePair<string, object>> secoes)
        {
            var html = new StringBuilder();
            html.Append("<html><head><meta charset=\"utf-8\"><title>").Append(WebUtility.HtmlEncode(titulo)).Append("</title></head><body>");
            html.Append("<h1>").Append(WebUtility.HtmlEncode(titulo)).Append("</h1>");
            if (parametros.Count > 0)
            {
                html.Append("<dl>");
                foreach (var parametro in parametros)
                    html.AppendFormat("<dt>{0}</dt><dd>{1}</dd>", WebUtility.HtmlEncode(parametro.Name),
                        WebUtility.HtmlEncode(string.Join(", ", parametro.Values.Cast<string>())));
                html.Append("</dl>");
            }
            foreach (var secao in secoes)
            {
                var tabela = Tabela(secao.Value);
                html.Append("<h2>").Append(WebUtility.HtmlEncode(secao.Key)).Append("</h2><table border=\"1\"><tr>");
                foreach (var coluna in tabela.Item1) html.Append("<th>").Append(WebUtility.HtmlEncode(coluna)).Append("</th>");
                html.Append("</tr>");
                foreach (var linha in tabela.Item2)
                {
                    html.Append("<tr>");
                    foreach (var valor in linha) html.Append("<td>").Append(WebUtility.HtmlEncode(valor)).Append("</td>");
                    html.Append("</tr>");
                }
                html.Append("</table>");
            }
            return html.Append("</body></html>").ToString();
        }

        /// <summary>
        /// The columns and rows of a data source: a DataTable's own, or the public properties of
        /// the records of an enumerable.
        /// </summary>
        internal static Tuple<List<string>, List<List<string>>> Tabela(object valor)
        {
            var colunas = new List<string>();
            var linhas = new List<List<string>>();
            var dataTable = valor as DataTable;
            if (dataTable != null)
            {
                foreach (DataColumn coluna in dataTable.Columns) colunas.Add(coluna.ColumnName);
                foreach (DataRow linha in dataTable.Rows)
                    linhas.Add(linha.ItemArray.Select(v => Convert.ToString(v, CultureInfo.CurrentCulture)).ToList());
            }
            else if (valor is IEnumerable)
            {
                PropertyDescriptorCollection propriedades = null;
                foreach (var registro in (IEnumerable)valor)
                {
                    if (registro == null) continue;
                    if (propriedades == null)
                    {
                        propriedades = TypeDescriptor.GetProperties(registro);
                        foreach (PropertyDescriptor p in propriedades) colunas.Add(p.Name);
                    }
                    linhas.Add(propriedades.Cast<PropertyDescriptor>().Select(p => Convert.ToString(p.GetValue(registro), CultureInfo.CurrentCulture)).ToList());
                }
            }
            return Tuple.Create(colunas, linhas);
        }
    }

    /// <summary>
    /// Writes lines of text as a PDF of A4 pages in Helvetica, 60 lines a page.
    /// </summary>
    internal static class PdfSimples
    {
        internal static byte[] Gerar(IEnumerable<string> linhas)
        {
            var paginas = new List<List<string>>();
            foreach (var linha in linhas)
            {
                if (paginas.Count == 0 || paginas[paginas.Count - 1].Count == 60) paginas.Add(new List<string>());
                paginas[paginas.Count - 1].Add(linha);
            }
            if (paginas.Count == 0) paginas.Add(new List<string>());

            var latin1 = Encoding.GetEncoding("ISO-8859-1");
            var objetos = new List<string>
            {
                "<< /Type /Catalog /Pages 2 0 R >>",
                null,
                "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>"
            };
            var kids = new List<string>();
            foreach (var pagina in paginas)
            {
                var conteudo = new StringBuilder("BT /F1 9 Tf 12 TL 40 800 Td\n");
                foreach (var linha in pagina)
                    conteudo.Append('(').Append(linha.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)")).Append(") Tj T*\n");
                conteudo.Append("ET");
                objetos.Add(string.Format("<< /Length {0} >>\nstream\n{1}\nendstream", latin1.GetByteCount(conteudo.ToString()), conteudo));
                objetos.Add(string.Format("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents {0} 0 R >>", objetos.Count));
                kids.Add(string.Format("{0} 0 R", objetos.Count));
            }
            objetos[1] = string.Format("<< /Type /Pages /Kids [{0}] /Count {1} >>", string.Join(" ", kids), kids.Count);

            using (var ms = new MemoryStream())
            {
                var posicoes = new List<long>();
                Escrever(ms, latin1, "%PDF-1.4\n");
                for (int i = 0; i < objetos.Count; i++)
                {
                    posicoes.Add(ms.Position);
                    Escrever(ms, latin1, string.Format("{0} 0 obj\n{1}\nendobj\n", i + 1, objetos[i]));
                }
                long xref = ms.Position;
                var tabela = new StringBuilder(string.Format("xref\n0 {0}\n0000000000 65535 f \n", objetos.Count + 1));
                foreach (var posicao in posicoes) tabela.AppendFormat("{0:D10} 00000 n \n", posicao);
                tabela.AppendFormat("trailer\n<< /Size {0} /Root 1 0 R >>\nstartxref\n{1}\n%%EOF\n", objetos.Count + 1, xref);
                Escrever(ms, latin1, tabela.ToString());
                return ms.ToArray();
            }
        }

        private static void Escrever(Stream stream, Encoding encoding, string texto)
        {
            var bytes = encoding.GetBytes(texto);
            stream.Write(bytes, 0, bytes.Length);
        }
    }
}
