/*
 * Configures and renders local RDLC reports through the WebForms ReportViewer control. Callers set
 * the definition (a path or raw bytes), subreports, data sources, parameters and page settings on
 * the properties. GerarReport then builds a fresh control from them, and Gerar, GerarBytes and
 * RetornaReportViewer all go through it. Gerar hands the control to a GerarReport helper for a
 * page script. GerarBytes renders to a byte array and leaves the MIME type and extension in public
 * fields. The object is marshaled by reference across AppDomains, and CarregaRelatorioAppDomain
 * creates a separate domain with legacy security policy switched on.
 */
using Microsoft.Reporting.WebForms;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Remoting.Lifetime;
using System.Security.Policy;
using System.Web;
using System.Web.UI;
using ReportParameter = Microsoft.Reporting.WebForms.ReportParameter;


namespace Jalritor.Util.Report
{
    /// <summary>
    /// As a MarshalByRefObject, instances are reached from other AppDomains through a proxy whose
    /// lifetime is set in InitializeLifetimeService.
    /// </summary>
    [Serializable]
    public class ReportViewer : MarshalByRefObject
    {
        /// <summary>
        /// Used only when ReportPath is empty, and must then be non-null because it is wrapped in a
        /// MemoryStream.
        /// </summary>
        public byte[] ReportDefinition { private get; set; }
        /// <summary>
        /// Takes precedence over ReportDefinition; GerarReport appends .rdlc when it is absent and
        /// writes the result back here.
        /// </summary>
        public string ReportPath { private get; set; }
        public List<ReportDataSource> ReportDataSource { get; set; }

        public List<SubreportDefinition> SubreportDefinition { get; set; }
        public SubreportProcessingEventHandler SubreportProcessing { private get; set; }

        /// <summary>
        /// Each pair becomes one report parameter, in dictionary enumeration order, ahead of the
        /// optional Logo parameter.
        /// </summary>
        public Dictionary<string, string> ReportParameter { get; set; }

        public string Logo = string.Empty;
        public bool AbrirNaPaginaLocal = false;
        public ModoImpressao ModoImpressao { private get; set; }
        public OrientacaoImpressao OrientacaoImpressao { private get; set; }
        /// <summary>
        /// Both stay null until GerarBytes copies them from the render call.
        /// </summary>
        public string extension;
        public string mimeType;
        /// <summary>
        /// Sizes in centimetres; zero or less leaves the element out of DeviceInfo, and width and
        /// height then fall back to OrientacaoImpressao.
        /// </summary>
        public decimal Width { get; set; }
        public decimal Height { get; set; }
        public decimal MarginLeft { get; set; }
        public decimal MarginRight { get; set; }
        public decimal MarginTop { get; set; }
        public decimal MarginBottom { get; set; }
        /// <summary>
        /// Replaced by each GerarReport call; only RetornaReportViewer reuses an existing one.
        /// </summary>
        private Microsoft.Reporting.WebForms.ReportViewer rptViewer = null;

        public ReportViewer()
        {
            this.ReportDataSource = new List<ReportDataSource>();
            this.SubreportDefinition = new List<SubreportDefinition>();

            ReportParameter = new Dictionary<string, string>();

            // PadraoRelatorio matches neither case in DeviceInfo, so by default no page size is
            // sent and the report's own applies.
            this.OrientacaoImpressao = OrientacaoImpressao.PadraoRelatorio;
        }
        public override object InitializeLifetimeService()
        {
            ILease lease = (ILease)base.InitializeLifetimeService();

            // Lease times can only be changed while the lease is still in its Initial state.
            Debug.Assert(lease.CurrentState == LeaseState.Initial);
            // Keeps the remote object alive for 240 minutes before its lease can expire.
            lease.InitialLeaseTime = TimeSpan.FromMinutes(240);
            return lease;
        }

        public Microsoft.Reporting.WebForms.ReportViewer RetornaReportViewer()
        {
            // Builds only on first use; later calls return the same control even if properties
            // changed meanwhile.
            if (rptViewer == null)
                this.GerarReport();

            return rptViewer;
        }

        public void CarregaRelatorioAppDomain(out AppDomain _casPolicyEnabledDomain)
        {
            InitializeLifetimeService();
            // This assembly's directory, taken from its CodeBase URI as a local path, becomes the
            // new domain's private probing path.
            string assemblyPath = Path.GetDirectoryName(new Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath);

            AppDomainSetup adSetup = new AppDomainSetup();

            adSetup.ApplicationBase = AppDomain.CurrentDomain.SetupInformation.ApplicationBase;
            adSetup.ConfigurationFile = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile;
            adSetup.LoaderOptimization = LoaderOptimization.MultiDomainHost;
            adSetup.PrivateBinPath = assemblyPath;

            // This switch turns on legacy code access security policy inside the new domain.
            adSetup.SetCompatibilitySwitches(new string[] { "NetFx40_LegacySecurityPolicy" });

            // Created with null evidence; nothing here loads code into the domain or unloads it.
            _casPolicyEnabledDomain = AppDomain.CreateDomain("Full Trust", null, adSetup);

        }

        public Microsoft.Reporting.WebForms.ReportViewer Gerar (UpdatePanel upp = null)
        {
            this.GerarReport();

            GerarReport gerarrep = new GerarReport(upp);

            if (AbrirNaPaginaLocal)
                gerarrep = gerarrep.asAbrirNaPaginaLocal();

            string script = gerarrep.Gerar(rptViewer, ModoImpressao, OrientacaoImpressao, Width, Height);
            // Without an UpdatePanel the script is registered on the current Page; a fresh Guid in
            // the key stops several reports in one request from replacing each other, since
            // ScriptManager ignores a repeated key. A handler that is not a Page gets nothing.
            if (upp == null && HttpContext.Current.Handler is Page pagina)
                ScriptManager.RegisterStartupScript(pagina, typeof(Page), "script_" + Guid.NewGuid().ToString(), script, true);

            return rptViewer;

        }

        public byte[] GerarBytes()
        {

            string mimeType = string.Empty;
            string encoding = string.Empty;
            string strbExtension = string.Empty;
            Microsoft.Reporting.WebForms.Warning[] warnings = null;
            string[] streamIds = null;

            this.GerarReport();

            // Built before the PDF fallback below, so the TIFF resolution check still sees the
            // mode the caller set.
            string deviceInfo = DeviceInfo();

            // Web, Download, LocalReport and Menu have no render format of their own and fall back
            // to PDF; this changes ModoImpressao for later calls as well.
            if (ModoImpressao == ModoImpressao.Web || ModoImpressao == ModoImpressao.Download || ModoImpressao == ModoImpressao.LocalReport
                || ModoImpressao == ModoImpressao.Menu)
                ModoImpressao = ModoImpressao.PDF;

            // The upper-cased enum name is the render format: PDF stays PDF, and a mode named
            // Excel becomes EXCEL, then EXCELOPENXML.
            string formatacao = ModoImpressao.ToString().ToUpper();
            formatacao = formatacao.Replace("EXCEL", "EXCELOPENXML");

            var retorno = rptViewer.LocalReport.Render(formatacao, deviceInfo, out mimeType, out encoding, out strbExtension, out streamIds, out warnings);

            extension = strbExtension;
            this.mimeType = mimeType;

            return retorno;

        }

        private string DeviceInfo ()
        {

            string deviceInfo = "<DeviceInfo>";
            deviceInfo += "<EmbedFonts>All</EmbedFonts>";

            if (ModoImpressao == ModoImpressao.TIFF)
            {
                deviceInfo += "<DpiX>600</DpiX><DpiY>600</DpiY>";
            }

            if (Width > 0)
            {
                // The comma becomes a dot so the size uses a dot as decimal separator: if Valor
                // yields 21,00, the element reads 21.00cm.
                deviceInfo += string.Format("<PageWidth>{0}cm</PageWidth>", Evvavex.Util.FormatHelper.Valor(Width, 2, 2).Replace(",", "."));
            }
            else
            {
                // With no explicit width, Retrato gives the A4 portrait width of 21cm and Paisagem
                // 29.7cm; other orientations leave it out.
                switch (OrientacaoImpressao)
                {
                    case OrientacaoImpressao.Retrato:
                        deviceInfo += string.Format("<PageWidth>21cm</PageWidth>");
                        break;
                    case OrientacaoImpressao.Paisagem:
                        deviceInfo += string.Format("<PageWidth>29.7cm</PageWidth>");
                        break;
                }
            }
            if (Height > 0)
            {
                deviceInfo += string.Format("<PageHeight>{0}cm</PageHeight>", Evvavex.Util.FormatHelper.Valor(Height, 2, 2).Replace(",", "."));
            }
            else
            {
                // Mirrors the width choice: Retrato is 29.7cm tall, Paisagem 21cm.
                switch (OrientacaoImpressao)
                {
                    case OrientacaoImpressao.Retrato:
                        deviceInfo += string.Format("<PageHeight>29.7cm</PageHeight>");
                        break;
                    case OrientacaoImpressao.Paisagem:
                        deviceInfo += string.Format("<PageHeight>21cm</PageHeight>");
                        break;
                }
            }

            // Margins are sent only when positive; otherwise the report's own margins apply.
            if (MarginLeft > 0)
                deviceInfo += string.Format("<MarginLeft>{0}cm</MarginLeft>", Evvavex.Util.FormatHelper.Valor(MarginLeft, 2, 2).Replace(",", "."));
            if (MarginRight > 0)
                deviceInfo += string.Format("<MarginRight>{0}cm</MarginRight>", Evvavex.Util.FormatHelper.Valor(MarginRight, 2, 2).Replace(",", "."));
            if (MarginTop > 0)
                deviceInfo += string.Format("<MarginTop>{0}cm</MarginTop>", Evvavex.Util.FormatHelper.Valor(MarginTop, 2, 2).Replace(",", "."));
            if (MarginBottom > 0)
                deviceInfo += string.Format("<MarginBottom>{0}cm</MarginBottom>", Evvavex.Util.FormatHelper.Valor(MarginBottom, 2, 2).Replace(",", "."));

            deviceInfo += "</DeviceInfo>";
            return deviceInfo;
        }
        
        private void GerarReport()
        {
            // A new control on every call, so data sources, parameters and subreports never carry
            // over from an earlier build.
            rptViewer = new Microsoft.Reporting.WebForms.ReportViewer();

            rptViewer.LocalReport.EnableExternalImages = true;

            if (!string.IsNullOrEmpty(ReportPath))
            {
                // A path containing .rdlc anywhere is left as is; Vendas becomes Vendas.rdlc.
                if (!ReportPath.Contains(".rdlc"))
                    ReportPath = ReportPath + ".rdlc";

                rptViewer.LocalReport.ReportPath = ReportPath;
            }
            else
            {
                var reportDefinition = new MemoryStream(ReportDefinition);
                rptViewer.LocalReport.LoadReportDefinition(reportDefinition);
            }

            foreach (var subreport in this.SubreportDefinition)
            {
                var report = new MemoryStream(subreport.Report);
                rptViewer.LocalReport.LoadSubreportDefinition(subreport.ReportName, report);
            }
            // Attached to each newly built report; if it was never set, adding null attaches
            // nothing.
            rptViewer.LocalReport.SubreportProcessing += this.SubreportProcessing;

            rptViewer.LocalReport.DataSources.Clear();
            foreach (ReportDataSource reportDataSource in ReportDataSource)
            {
                // A non-null dataSourceValue wins and must be enumerable or the cast throws;
                // dataTableValue is used only when it is null.
                if (reportDataSource.dataSourceValue != null)
                {
                    rptViewer.LocalReport.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource(reportDataSource.name, (System.Collections.IEnumerable)reportDataSource.dataSourceValue));
                }
                else
                {
                    rptViewer.LocalReport.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource(reportDataSource.name, reportDataSource.dataTableValue));
                }
            }

            #region PARAMETROS
            //Soma + 1 de todos os parametros
            int totalParametros = 0;
            if (!string.IsNullOrEmpty(Logo))
                totalParametros++;
            // The dictionary count plus one slot for Logo: two entries and a logo give length 3,
            // with Logo at index 2.
            totalParametros = totalParametros + ReportParameter.Count();

            ReportParameter[] Parametro = new ReportParameter[totalParametros];

            int i = 0;
            foreach (KeyValuePair<string, string> parametro in ReportParameter)
            {
                Parametro[i] = new ReportParameter(parametro.Key, parametro.Value);
                i += 1;
            }

            if (!string.IsNullOrEmpty(Logo))
            {
                string url = "file:///" + Logo;

                Parametro[i] = new ReportParameter("Logo", url);
            }

            // SetParameters is skipped when there are no parameters at all.
            if (totalParametros > 0)
            {
                rptViewer.LocalReport.SetParameters(Parametro);
            }
            #endregion

            rptViewer.LocalReport.Refresh();
        }
    }
}
