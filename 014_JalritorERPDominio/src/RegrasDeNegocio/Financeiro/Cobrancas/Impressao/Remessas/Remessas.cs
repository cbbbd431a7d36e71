/*
 * Prints a collection remittance report from a filled FiltrosRemessaCobranca. Gerar and GerarBytes
 * build the same report: Gerar renders it into the UpdatePanel given at construction, and
 * GerarBytes returns its bytes.
 */
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Impressao.Remessas
{
    public class Remessas
    {
        UpdatePanel upp;
        DataBaseEntities db = null;

        public Remessas(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
            // Only Gerar uses the panel; GerarBytes does not need it.
            this.upp = upp;
        }

        public void Gerar(FiltrosRemessaCobranca filtros)
        {
            GerarRelatorio(filtros)
                .Gerar(upp);
        }

        public byte[] GerarBytes(FiltrosRemessaCobranca filtros)
        {
            return GerarRelatorio(filtros)
                .GerarBytes();
        }

        private ReportViewer GerarRelatorio(FiltrosRemessaCobranca filtros)
        {
            ReportViewer ReportViewer = new ReportViewer();

            ReportViewer.ReportDefinition = Rec_RemessaCobranca.RemessaCobranca;
            // The filter's list is passed as it stands, so an empty list gives no rows.
            ReportViewer.ReportDataSource.Add(
                new ReportDataSource("MV_RemessasCobranca", filtros.RemessasCobranca)
            );
            // The header values come from the filter, while the user name comes from the context's
            // active user.
            ReportViewer.ReportParameter.Add("NumeroRemessa", filtros.NumeroRemessa.ToString());
            ReportViewer.ReportParameter.Add("Empresa", filtros.Empresa);
            ReportViewer.ReportParameter.Add("Banco", filtros.Banco);
            ReportViewer.ReportParameter.Add("Usuario", db.UsuarioAtivo.Descricao);

            // The report logo is tied to the filter's company code.
            ReportViewer.CodEmpresaLogo = filtros.CodEmpresas;
            ReportViewer.ModoImpressao = Util.ModoImpressao.Menu;

            return ReportViewer;
    }
    }
}
