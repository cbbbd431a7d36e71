/*
 * Produces the divergent-notes report. It loads the rows through CarregarDados, binds them to an
 * embedded report definition in a ReportViewer set to PDF, and then either renders the report into
 * the UpdatePanel or returns it as bytes. Both public entry points go through the same
 * GerarRelatorio setup.
 */
using System.Web.UI;
using Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.ListagemNotasDivergentesRegistro1923.ModelView;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.Util;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.Relatorios.Fiscal.ApuracaoIcmsST.ListagemNotasDivergentesRegistro1923
{
    public partial class ListagemNotasDivergentes
    {
        /// <summary>
        /// Used only by Gerar as the place to render the report. GerarBytes does not use it.
        /// </summary>
        private UpdatePanel upp;
        private DataBaseEntities db = null;

        public ListagemNotasDivergentes(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();

            this.upp = upp;
        }

        public void Gerar(FiltrosListagemNotasDivergentes filtros)
        {
            var relatorio = GerarRelatorio(filtros);

            relatorio.Gerar(this.upp);
        }

        public byte[] GerarBytes(FiltrosListagemNotasDivergentes filtros)
        {
            var relatorio = GerarRelatorio(filtros);

            return relatorio.GerarBytes();
        }

        private ReportViewer GerarRelatorio(FiltrosListagemNotasDivergentes filtros)
        {
            var notasDivergentes = CarregarDados(filtros);

            var relatorio = new ReportViewer();
            relatorio.ReportDefinition = Rec_ListagemNotasDivergentes.ListagemNotasDivergentes;
            // The rows are handed to the report definition under this name.
            relatorio.ReportDataSource.Add(new ReportDataSource("MV_NotasDivergentes", notasDivergentes));

            // The company shown in the report logo is taken from the filter's CodEmpresas.
            relatorio.CodEmpresaLogo = filtros.CodEmpresas;
            relatorio.ModoImpressao = ModoImpressao.PDF;
            relatorio.Width = 21.0m;
            relatorio.AbrirNaPaginaLocal = filtros.AbrirNaPaginaLocal;

            return relatorio;
        }
    }
}
