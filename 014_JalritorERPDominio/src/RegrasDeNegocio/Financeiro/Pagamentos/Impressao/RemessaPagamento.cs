/*
 * Builds the payment remittance report from the embedded report definition and either renders it
 * into a web UpdatePanel or returns the rendered bytes. Both public methods go through
 * GerarRelatorio, which attaches the rows, the bank parameter and the logo company code and fixes
 * the output to PDF, so the two paths always produce the same report.
 */
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using System.Web;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao
{
    public class RemessaPagamento
    {
        private UpdatePanel upp;

        private DataBaseEntities db = null; /// Base de dados

        /// <summary>
        /// When no context is passed a new DataBaseEntities is created; the panel is only used by
        /// Gerar, never by GerarBytes.
        /// </summary>
        public RemessaPagamento(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            this.upp = upp;
        }

        public void Gerar(FiltrosRemessaPagamento filtros)
        {
            ReportViewer reportViewer = GerarRelatorio(filtros);
            reportViewer.Gerar(upp);
        }

        public byte[] GerarBytes(FiltrosRemessaPagamento filtros)
        {
            ReportViewer reportViewer = GerarRelatorio(filtros);
            return reportViewer.GerarBytes();
        }

        private ReportViewer GerarRelatorio(FiltrosRemessaPagamento filtros)
        {
            ReportViewer relatorio = new ReportViewer();
            relatorio.ReportDefinition = Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Rec_RemessaPagamento.RemessaPagamento;
            // The list is passed as given, under the data source name the report definition reads
            // its rows from.
            relatorio.ReportDataSource.Add(new Relatorios.Impressao.ReportDataSource("MV_RemessaPagamento", filtros.RemessaPagamentos));
            relatorio.ReportParameter.Add("Banco", filtros.Banco);
            relatorio.CodEmpresaLogo = filtros.CodEmpresas;
            // PDF is set here for both Gerar and GerarBytes.
            relatorio.ModoImpressao = ModoImpressao.PDF;
            return relatorio;
        }
    }
}
