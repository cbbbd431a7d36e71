/*
 * Builds the import-process tracking report: GerarRelatorio stores the filters, loads the process
 * rows and the printed filter lines, and then configures a ReportViewer with the data, the
 * "Filtro" subreport, one string parameter per column flag, and a width computed from those same
 * flags. Gerar renders that viewer into the UpdatePanel given to the constructor, and GerarBytes
 * returns its bytes instead. If no process is found, a warning exception is thrown and no viewer
 * is built.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Relatorios.Comex.AcompanhamentoProcessos.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Filtros;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util;
using Evvavex.Util;

namespace Jalritor.ERP.Dominio.Relatorios.Comex.AcompanhamentoProcessos
{
    public partial class AcompanhamentoProcessos
    {
        /// <summary>
        /// Target panel that Gerar hands to ReportViewer.Gerar when rendering.
        /// </summary>
        private UpdatePanel upp;
        /// <summary>
        /// Context used for the session user's company code when choosing the report logo.
        /// </summary>
        private DataBaseEntities _db = null;
        /// <summary>
        /// Rows filled by CarregarDados and bound as the "MV_AcompanhamentoProcessos" data source.
        /// </summary>
        List<MV_AcompanhamentoProcessos> acompanhamentoProcessos;
        private FiltrosAcompanhamentoProcessos filtros;
        /// <summary>
        /// Lines shown by the "Filtro" subreport; the list is created once in the constructor and
        /// CarregaFiltros appends to it.
        /// </summary>
        private List<Filtro> listFiltro;
       

        /// <summary>
        /// Construtor
        /// </summary>
        public AcompanhamentoProcessos(UpdatePanel upp, DataBaseEntities db = null)
        {
            // A context passed by the caller is reused; otherwise the instance creates its own.
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
            this.upp = upp;
            this.listFiltro = new List<Filtro>();
        }

        /// <summary>
        /// Gerar relatorio
        /// </summary>
        /// <param name="filtros"></param>
        public void Gerar(FiltrosAcompanhamentoProcessos filtros)
        {
            // Gerar and GerarBytes both go through GerarRelatorio, so an empty result raises the
            // same warning on either path.
            GerarRelatorio(filtros).Gerar(this.upp);
        }

        public byte[] GerarBytes(FiltrosAcompanhamentoProcessos filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }

        public ReportViewer GerarRelatorio(FiltrosAcompanhamentoProcessos filtros)
        {
            // The field must be set before CarregarDados, because CarregaFiltros reads
            // this.filtros rather than a parameter.
            this.filtros = filtros;
            CarregarDados();

            ReportViewer report = new ReportViewer();
            report.ReportDefinition = Rec_AcompanhamentoProcessos.RL_AcompanhamentoProcessos;
            // The name "MV_AcompanhamentoProcessos" has to match the dataset name inside the
            // report definition, or the rows are not bound.
            report.ReportDataSource.Add(new ReportDataSource("MV_AcompanhamentoProcessos", acompanhamentoProcessos));
            report.SubreportDefinition.Add(new SubreportDefinition("Filtro", Rec_Filtro.Filtro));
            // The subreport gets its data only through this handler, which supplies listFiltro
            // when the report engine asks for it.
            report.SubreportProcessing = new Microsoft.Reporting.WebForms.SubreportProcessingEventHandler(LocalReport_SubreportProcessing);
            // Every flag is passed as bool.ToString(), so the report receives "True" or "False" as
            // text.
            report.ReportParameter.Add("MostrarCanalDI", this.filtros.MostrarCanalDI.ToString());
            report.ReportParameter.Add("NumeroOrigem", this.filtros.NumeroOrigem.ToString());
            report.ReportParameter.Add("MostrarExportador", this.filtros.MostrarExportador.ToString());
            report.ReportParameter.Add("MostrarFreeTime", this.filtros.MostrarFreeTime.ToString());
            report.ReportParameter.Add("MostrarPeso", this.filtros.MostrarPeso.ToString());
            report.ReportParameter.Add("MostrarPrazoRegistro", this.filtros.MostrarPrazoRegistro.ToString());
            report.ReportParameter.Add("TotalizarProcessosBLAgrupados", this.filtros.TotalizarProcessosBLAgrupados.ToString());
            report.ReportParameter.Add("MostrarAgenteBL", this.filtros.MostrarAgenteBL.ToString());
            report.ReportParameter.Add("MostrarDataPresencaCarga", this.filtros.MostrarDataPresencaCarga.ToString());
            // The parameter is named "MostrarContainers" while the property is MostrarContaineres;
            // the report definition uses the parameter name.
            report.ReportParameter.Add("MostrarContainers", this.filtros.MostrarContaineres.ToString());
            report.ReportParameter.Add("MostrarDI", this.filtros.MostrarDI.ToString());
            report.ReportParameter.Add("MostrarDataProntidaoCarga", this.filtros.MostrarDataProntidaoCarga.ToString());
            report.ReportParameter.Add("MostrarNavio", this.filtros.MostrarNavio.ToString());
            
            
            report.ModoImpressao = filtros.ModoImpressao;
            // The logo uses the session user's company code when its converted value is positive,
            // and company 1 otherwise.
            report.CodEmpresaLogo = ConversorHelper.Int(_db.SessionUser.CodEmpresa) > 0 ? ConversorHelper.Int(_db.SessionUser.CodEmpresa) : 1;

            // The width starts at 53.8 and each enabled column flag adds its own amount. With only
            // MostrarExportador and MostrarAgenteBL enabled, it is 53.8 + 9 + 10 = 72.8; with
            // every flag enabled, it is 103.17.
            decimal largura = 53.8M;
            if (this.filtros.MostrarCanalDI)
                largura = largura + 2.5M;
            if (this.filtros.MostrarExportador)
                largura = largura + 9M;
            if (this.filtros.MostrarFreeTime)
                largura = largura + 4M;
            if (this.filtros.MostrarPeso)
                largura = largura + 2.5M;
            if (this.filtros.MostrarPrazoRegistro)
                largura = largura + 1.9M;
            if (this.filtros.NumeroOrigem)
                largura = largura + 4M;
            if (this.filtros.TotalizarProcessosBLAgrupados)
                largura = largura + 4M;
            if (this.filtros.MostrarAgenteBL)
                largura = largura + 10M;
            if (this.filtros.MostrarDataPresencaCarga)
                largura = largura + 2.5M;
            if (this.filtros.MostrarDI)
                largura = largura + 2.5M;
            if (this.filtros.MostrarContaineres)
                largura = largura + 2.3M;
            if (this.filtros.MostrarDataProntidaoCarga)
                largura = largura + 1.92M;
            if (this.filtros.MostrarNavio)
                largura = largura + 2.25M;

            report.Width = largura;

            return report;
        }

        /// <summary>
        /// The filter lines are built before the processes are loaded. When no process comes back,
        /// the method throws a RegraDeNegocioException flagged as a warning, which stops
        /// GerarRelatorio before any viewer is created.
        /// </summary>
        private void CarregarDados()
        {
            CarregaFiltros();
            this.acompanhamentoProcessos = CarregarProcessos();

            if (this.acompanhamentoProcessos.Count == 0)
                throw new RegraDeNegocioException("Nenhum processo encontrado.").asWarning();
        }

        private void CarregaFiltros()
        {
            // Each filter line is added only when its code or value is set; the codes decide
            // whether the line appears, and the description fields supply the text that is
            // printed.
            if (filtros.CodStatusProcessos.Count() > 0)
                listFiltro.Add(new Filtro("Status Processos:", String.Join(", ", filtros.StatusProcessos.ToArray())));
            if (filtros.CodImportador > 0)
                listFiltro.Add(new Filtro("Importador:", filtros.Importador));
            if (filtros.CodExportador > 0)
                listFiltro.Add(new Filtro("Exportador:", filtros.Exportador));
            if (filtros.CodComprador > 0)
                listFiltro.Add(new Filtro("Comprador:", filtros.Comprador));

            // A single period line is added when either date is present; both nullable dates are
            // passed through, so one of them may be null.
            if(filtros.DataInicial.HasValue || filtros.DataFinal.HasValue)
                listFiltro.Add(new Filtro("Período:", filtros.DataInicial, filtros.DataFinal));
            // A zero or negative DiasRegistro adds no line.
            if(filtros.DiasRegistro > 0)
                listFiltro.Add(new Filtro("Dias p/ Registro:", filtros.DiasRegistro.String()));
        }
        /// <summary>
        /// Indica os datasources para os subreports
        /// </summary>
        void LocalReport_SubreportProcessing(object sender, Microsoft.Reporting.WebForms.SubreportProcessingEventArgs e)
        {
            // Only the subreport named "Filtro" receives data; any other subreport path gets no
            // data source from this handler.
            if (e.ReportPath == "Filtro")
                e.DataSources.Add(new Microsoft.Reporting.WebForms.ReportDataSource("Filtro", listFiltro));
        }

    }

    /// <summary>
    /// Filter values coming from the screen. The code lists and flags drive the report, and the
    /// description strings are used only in the printed filter lines.
    /// </summary>
    public class FiltrosAcompanhamentoProcessos
    {
        //--Combo Status processos
        public List<int> CodStatusProcessos { get; set; }
        public List<string> StatusProcessos { get; set; }

        //--Importador
        public int CodImportador { get; set; }
        public string Importador { get; set; }

        //--Exportador
        public int CodExportador { get; set; }
        public string Exportador { get; set; }
        //--Comprador
        public int CodComprador { get; set; }
        public string Comprador { get; set; }

        //--Período
        public DateTime? DataInicial { get; set; }
        public DateTime? DataFinal { get; set; }
        public int DataTipo { get; set; }
        //--Checkers
        public bool MostrarFreeTime { get; set; }
        public bool MostrarPrazoRegistro { get; set; }
        public bool MostrarExportador { get; set; }
        public bool MostrarPeso { get; set; }
        public bool MostrarCanalDI { get; set; }
        public bool TotalizarProcessosBLAgrupados { get; set; }
        /// <summary>
        /// Only a value greater than zero adds the "Dias p/ Registro" line.
        /// </summary>
        public int DiasRegistro { get; set; }
        //--Modo de Impressão(Radio Button)
        public ModoImpressao ModoImpressao { get; set; }
        public bool NumeroOrigem { get; set; }
        public bool MostrarAgenteBL { get; set; }
        public bool MostrarDataPresencaCarga { get; set; }
        public bool MostrarContaineres { get; set; }
        public bool MostrarDI { get; set; }
        public bool MostrarDataProntidaoCarga { get; set; }
        public bool MostrarNavio { get; set; }

    }
}
