/*
 * Sends report files to the user as Excel through GerarReport, tied to the optional UpdatePanel
 * given at construction. The source is either the built-in default template held in a resource or
 * a stored file looked up by key. In both cases the bytes are turned into text with the system
 * default encoding before being passed on.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.Report;
using Jalritor.Util.UI;
using System.Text;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Configuracoes.Arquivos
{
    public class DownloadArquivos
    {

        private DataBaseEntities _db;

        private UpdatePanel _upp;

        public DownloadArquivos(DataBaseEntities db = null, UpdatePanel upp = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();

            _upp = upp;
        }

        public void DownloadArquivoPadrao()
        {            
            new GerarReport(_upp).Gerar(Encoding.Default.GetString(Rec_RelatorioPersonalizadoPadrao.RL_RelatorioPersonalizadoPadrao), GerarReport.Format.EXCEL, "ReportExemplo", true);
        }

        public void DownloadArquivoGrid(int codArquivos)
        {
            // The stored description goes where the default download passes its fixed name.
            TAB_GeradorRelatoriosArquivos tab = new PesquisarArquivos(_db).Pesquisar(codArquivos);

            new GerarReport(_upp).Gerar(Encoding.Default.GetString(tab.ArquivoBytes), GerarReport.Format.EXCEL, tab.Descricao, true);
        }
    }
}
