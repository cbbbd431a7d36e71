/*
 * Builds the collection remittance report from caller-supplied filters and rows, then renders it
 * into a page's UpdatePanel or returns it as a file. Both public methods share one private
 * builder, so the two outputs carry identical data and parameters. The only database read is the
 * active user's description, printed as Usuario.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobranca.Impressao.Remessa
{
    public class RemessaCobranca
    {
        private UpdatePanel upp;
        private DataBaseEntities db = null;
        /// <summary>
        /// Without a context argument a fresh DataBaseEntities is created and kept for this
        /// object's life, and only the active user is read from it.
        /// </summary>
        public RemessaCobranca(UpdatePanel upp, DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
            this.upp = upp;
        }
        public void Gerar(FiltrosRemessaCobranca filtros)
        {
            GerarRelatorio(filtros).Gerar(upp);
        }
        public byte[] GerarBytes(FiltrosRemessaCobranca filtros)
        {
            return GerarRelatorio(filtros).GerarBytes();
        }
        private ReportViewer GerarRelatorio(FiltrosRemessaCobranca filtros)
        {
            ReportViewer retorno = new ReportViewer();
            // The data source name and parameter names are fixed strings that must match what this
            // report definition expects.
            retorno.ReportDefinition = Rec_RemessaCobranca.RemessaCobranca;
            retorno.ReportDataSource.Add(new ReportDataSource("MV_RemessasCobranca", filtros.RemessasCobranca));
            retorno.ReportParameter.Add("NumeroRemessa", filtros.NumeroRemessa.ToString());
            retorno.ReportParameter.Add("Empresa", filtros.Empresa);
            retorno.ReportParameter.Add("Banco", filtros.Banco);
            retorno.ReportParameter.Add("Usuario", db.UsuarioAtivo.Descricao);
            retorno.CodEmpresaLogo = filtros.CodEmpresas;
            // PDF is set here, so both Gerar and GerarBytes produce PDF output.
            retorno.ModoImpressao = Util.ModoImpressao.PDF;
            return retorno;
        }
    }
}
