/*
 * Produces arrivals data either for on-screen viewing or as a printed report. Both paths call
 * CarregarChegadas first, with false for the screen and true for the report, and then read the
 * chegadas field it leaves behind.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Relatorios.Comex.Chegadas.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.Report;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.Relatorios.Comex.Chegadas
{
    public sealed partial class Chegadas
    {
        private readonly DataBaseEntities db;
        private readonly UpdatePanel upp;
        private readonly FiltrosChegadas filtros;
        private MV_Chegadas chegadas;

        public Chegadas(UpdatePanel upp, FiltrosChegadas filtros, DataBaseEntities db = null)
        {
            // With no context passed in, the instance creates its own.
            this.db = db ?? new DataBaseEntities();
            this.upp = upp;
            this.filtros = filtros;
        }

        public MV_Chegadas GerarDadosVisualizarEmTela()
        {
            CarregarChegadas(false);
            return chegadas;
        }

        public void Gerar() => GerarRelatorio().Gerar(upp);

        private Impressao.ReportViewer GerarRelatorio()
        {
            CarregarChegadas(true);
            // An empty product list stops with a warning instead of printing a blank report.
            if (chegadas.MV_ChegadasProdutosRelatorio.Count == 0) throw new RegraDeNegocioException( "Nenhum produto encontrado.").asWarning();

            var rptViewer = new Impressao.ReportViewer()
            {
                ReportDefinition = Rec_Chegadas.RL_ComexCalendarioChegadas,
            };

            rptViewer.ReportDataSource.Add(new Impressao.ReportDataSource("MV_Chegadas", chegadas.MV_ChegadasProdutosRelatorio));
            rptViewer.ModoImpressao = filtros.ModoImpressao;

            if(chegadas.MV_DatasChegadas.Count > 0)
            {
                var numColunas = chegadas.MV_DatasChegadas.Count;
                // Width grows by 2 per date column; for example, 3 dates give 19.5 + 6 = 25.5.
                rptViewer.Width = 19.5M + (numColunas * 2);
            } else
            {
                rptViewer.Width = 25;
            }
            // A session company code that converts to zero or less falls back to logo 1.
            rptViewer.CodEmpresaLogo = (ConversorHelper.Int(db.SessionUser.CodEmpresa) > 0)
                ? ConversorHelper.Int(db.SessionUser.CodEmpresa) : 1;

            return rptViewer;
        }
    }
}
