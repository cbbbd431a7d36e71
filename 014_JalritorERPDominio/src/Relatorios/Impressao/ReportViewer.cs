// The domain's report viewer: Jalritor.Util.Report.ReportViewer (028) with the company logo
// and the site path the domain's reports set, and a copy loaded in its own AppDomain.
using System;
using System.IO;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.Relatorios.Impressao
{
    [Serializable]
    public class ReportViewer : Jalritor.Util.Report.ReportViewer
    {
        /// <summary>
        /// Company whose logo goes to the report's "Logo" parameter (0: none).
        /// </summary>
        public int CodEmpresaLogo { get; set; }

        /// <summary>
        /// Physical folder of the site (Server.MapPath("")), where the IMG folder lies.
        /// </summary>
        public string caminhoSistema { get; set; }

        /// <summary>
        /// Creates the report's AppDomain and returns a viewer living in it; the caller unloads
        /// the domain once the report is built.
        /// </summary>
        public new ReportViewer CarregaRelatorioAppDomain(out AppDomain _casPolicyEnabledDomain)
        {
            base.CarregaRelatorioAppDomain(out _casPolicyEnabledDomain);
            return (ReportViewer)_casPolicyEnabledDomain.CreateInstanceAndUnwrap(typeof(ReportViewer).Assembly.FullName, typeof(ReportViewer).FullName);
        }

        public new Microsoft.Reporting.WebForms.ReportViewer Gerar(UpdatePanel upp = null)
        {
            DefineLogo();
            return base.Gerar(upp);
        }

        public new byte[] GerarBytes()
        {
            DefineLogo();
            return base.GerarBytes();
        }

        public new Microsoft.Reporting.WebForms.ReportViewer RetornaReportViewer()
        {
            DefineLogo();
            return base.RetornaReportViewer();
        }

        /// <summary>
        /// Company 7 gives IMG/LogoMenor_7.jpg under the site folder; when that file is missing,
        /// IMG/LogoMenor.jpg. A logo set by the caller stays.
        /// </summary>
        private void DefineLogo()
        {
            if (CodEmpresaLogo <= 0 || !string.IsNullOrEmpty(Logo))
                return;

            string caminho = caminhoSistema;
            if (string.IsNullOrEmpty(caminho) && System.Web.HttpContext.Current != null)
                caminho = System.Web.HttpContext.Current.Server.MapPath("~/");
            if (string.IsNullOrEmpty(caminho))
                caminho = AppDomain.CurrentDomain.BaseDirectory;

            string logo = Path.Combine(caminho, "IMG", "LogoMenor_" + CodEmpresaLogo + ".jpg");
            if (!File.Exists(logo))
                logo = Path.Combine(caminho, "IMG", "LogoMenor.jpg");

            if (File.Exists(logo))
                Logo = logo;
        }
    }
}
