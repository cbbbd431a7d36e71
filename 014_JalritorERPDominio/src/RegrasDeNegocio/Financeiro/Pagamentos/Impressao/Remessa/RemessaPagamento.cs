/*
 * Builds the payment remittance report from rows the caller passes in, then renders it into the
 * stored UpdatePanel or returns it as bytes. Gerar and GerarBytes share GerarRelatorio, so both
 * outputs carry the same data and settings.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Remessa
{
    public class RemessaPagamento
    {
        private UpdatePanel upp;
        private DataBaseEntities db = null;
        /// <summary>
        /// Without a context argument, a new DataBaseEntities is created for this object.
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
            GerarRelatorio(filtros).Gerar(upp);
        }
        public byte[] GerarBytes(FiltrosRemessaPagamento filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }
        private ReportViewer GerarRelatorio(FiltrosRemessaPagamento filtros)
        {
            ReportViewer retorno = new ReportViewer();
            retorno.ReportDefinition = Rec_RemessaPagamento.RemessaPagamento;
            retorno.ReportDataSource.Add(new ReportDataSource("MV_RemessaPagamento", filtros.RemessaPagamentos));
            // Banco is the only report parameter; the logo is picked by CodEmpresas.
            retorno.ReportParameter.Add("Banco", filtros.Banco);
            retorno.CodEmpresaLogo = filtros.CodEmpresas;
            retorno.ModoImpressao = Util.ModoImpressao.PDF;
            return retorno;
        }
    }
}
