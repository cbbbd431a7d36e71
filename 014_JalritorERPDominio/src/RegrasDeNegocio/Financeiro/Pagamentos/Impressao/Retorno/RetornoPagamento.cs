/*
 * Builds the payment return report, reading its rows from the database for the bank chosen in the
 * filter instead of taking them from the caller. The same context serves the TAB_Bancos lookup and
 * the Retornos loader. Gerar renders into the stored UpdatePanel, and GerarBytes returns the file
 * as bytes.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Retorno
{
    public class RetornoPagamento
    {
        private UpdatePanel upp;
        private DataBaseEntities db = null;
        /// <summary>
        /// A context passed in is reused for the bank lookup and return loading; otherwise a new
        /// one is created and kept.
        /// </summary>
        public RetornoPagamento(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
            this.upp = upp;
        }
        public void Gerar(FiltrosRetornoPagamento filtros)
        {
            GerarRelatorio(filtros).Gerar(upp);
        }
        public byte[] GerarBytes(FiltrosRetornoPagamento filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }
        private ReportViewer GerarRelatorio(FiltrosRetornoPagamento filtros)
        {
            // The rows are queried again on every build, so calling both Gerar and GerarBytes
            // reads the database twice.
            ReportViewer retorno = new ReportViewer();
            retorno.ReportDefinition = Rec_RetornoPagamento.RetornoPagamento;
            // Rows are loaded at print time from the return loaded for the bank CodBanco, not
            // passed in by the caller as in the remittance report.
            retorno.ReportDataSource.Add(new ReportDataSource("MV_RetornoPagamento", new Retornos.Retornos(new IntegracoesBancarias.Entidades.MV_Filtros(), db).CarregaRetornoImpressao(db.TAB_Bancos.Find(filtros.CodBanco))));
            retorno.ReportParameter.Add("Banco", filtros.Banco);
            retorno.CodEmpresaLogo = filtros.CodEmpresas;
            retorno.ModoImpressao = Util.ModoImpressao.PDF;
            return retorno;
        }
    }
}
