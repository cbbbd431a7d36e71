/*
 * Opens a stored tax slip for the user, looked up by its code through PesquisarGuiaICMS on the
 * shared context. AbrirXml decodes the stored XML bytes as UTF-8, writes them to a file under the
 * web application's GNRE/XML folder and runs a script that opens that file in a new browser tab.
 * AbrirPDF hands the stored PDF bytes to the report generator bound to the caller's UpdatePanel.
 * In both methods a slip without the content, or any exception raised inside the try block, is
 * reported to the user through a Notificator on that panel rather than thrown.
 */
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.Report;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Notification;
using System;
using System.IO;
using System.Web;
using System.Web.UI;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento 
{
    public class Arquivo
    {
        DataBaseEntities _db;

        public Arquivo(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public void AbrirXml(int codGuia, UpdatePanel upp)
        {
            // The lookup runs before the try block, so an exception raised while searching reaches
            // the caller instead of becoming a notification.
            var guia = new ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS.PesquisarGuiaICMS(_db).Pesquisar(codGuia);

            try
            {
                if (guia.XMLConsultaGuia != null)
                {
                     string xmlString = System.Text.Encoding.UTF8.GetString(guia.XMLConsultaGuia);

                    // Define o diretório onde o arquivo será salvo
                     string diretorioUsuario = "../GNRE/XML/";

                    // Directory.CreateDirectory does nothing when the folder already exists, so
                    // this step only ensures the target folder is there before the write.
                    if (!File.Exists(HttpContext.Current.Server.MapPath(diretorioUsuario)))
                    {
                        Directory.CreateDirectory(HttpContext.Current.Server.MapPath(diretorioUsuario));
                    }

                    // The name carries a 14-digit stamp from year down to second, so two exports
                    // within the same second produce the same name and the second write replaces
                    // the first file.
                    string nomeArquivo = "XML_Guia_" + DateTime.Now.ToString("yyyyMMddHHmmss") + ".xml";

                    // Combina os caminhos para criar o caminho completo do arquivo
                    string caminhoCompleto = Path.Combine(diretorioUsuario, nomeArquivo);

                    // Escreve o conteúdo XML no arquivo
                    File.WriteAllText(HttpContext.Current.Server.MapPath(caminhoCompleto), xmlString);

                    // The script opens the relative path, not the mapped physical one, so the
                    // browser resolves it against the current page's URL; this works only while
                    // the page sits where "../GNRE/XML/" reaches the folder written above.
                    JavaScriptHelper.ExecutaScript("window.open('" + caminhoCompleto + "', '_blank')", false, true);
                }
                else
                {
                    new Notificator().notification("XML da guia não encontrado.", upp);
                }
            }
            catch (Exception ex)
            {
                new Notificator().notification(ex, upp);
            }
        }
        public void AbrirPDF(int codGuia, UpdatePanel upp)
        {
            var guia = new ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaICMS.PesquisarGuiaICMS(_db).Pesquisar(codGuia);

            try
            {
                if (guia.PDFGuia != null)
                {
                    // The stream lives only while GerarReport.Gerar runs and is disposed as soon
                    // as it returns.
                    using (var ms = new System.IO.MemoryStream(guia.PDFGuia))
                    {
                        var gerarReport = new Util.Report.GerarReport(upp);
                        gerarReport.Gerar(ms);
                    }
                }
                else
                {
                    new Notificator().notification("PDF da guia não encontrado para realizar a impressão.", upp);
                }
            }
            catch (Exception ex)
            {
                new Notificator().notification(ex, upp);
            }
        }
    }
}
