using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Pagamentos.Impressao.Retorno
{
    public class RetornoPagamento
    {
        private UpdatePanel upp;
        private DataBaseEntities db = null;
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
            ReportViewer retorno = new ReportViewer();
            retorno.ReportDefinition = Rec_RetornoPagamento.RetornoPagamento;
            // Rows are loaded at print time from the stored return for CodBanco, not passed in by
            // the caller as in the remittance report.
            retorno.ReportDataSource.Add(new ReportDataSource("MV_RetornoPagamento", new Pagamentos.RetornoPagamento(null).CarregaRetornoImpressao(filtros.CodBanco)));
            retorno.ReportParameter.Add("Banco", filtros.Banco);
            retorno.CodEmpresaLogo = filtros.CodEmpresas;
            retorno.ModoImpressao = Util.ModoImpressao.PDF;
            return retorno;
        }
    }
}
