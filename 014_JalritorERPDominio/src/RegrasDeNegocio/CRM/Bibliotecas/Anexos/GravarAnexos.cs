/*
 * Saves uploaded files as attachments of a library content item. For each file a row is validated,
 * inserted with a placeholder file name and saved. The file is then written to the client's
 * directory for that content item, and the row is updated with the name the helper returns and
 * saved again. Every file is committed on its own, so rows saved before a failure stay.
 */
using System;
using System.IO;
using System.Web.Hosting;
using System.Web.UI.WebControls;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Anexos
{
    public class GravarAnexos
    {
        private DataBaseEntities db;

        /// <summary>
        /// Always creates its own context; no shared context can be passed in.
        /// </summary>
        public GravarAnexos()
        {
            this.db = new DataBaseEntities();
        }

        public void Gravar(Entidades.Anexo anexo)
        {
            //Limpa o nome do arquivo caso o folder interno seja passado
            String pathTemp = String.Empty;
            String nomeArquivo = String.Empty;
            try
            {
                crm_TAB_BibliotecaConteudoAnexos bibliotecaConAnx;

                crm_TAB_BibliotecaConteudo bibliotecaCon = null;

                // A supplied entity avoids a lookup; the new rows still take their key from
                // anexo.CodBibliotecaConteudo.
                if (anexo.crm_TAB_BibliotecaConteudo == null)
                    bibliotecaCon = db.crm_TAB_BibliotecaConteudo.Find(anexo.CodBibliotecaConteudo);
                else
                    bibliotecaCon = anexo.crm_TAB_BibliotecaConteudo;
                foreach (var arq in anexo.Arquivos)
                {
                    // Reset on each pass, so a failure before the directory is known gives the
                    // cleanup an empty directory rather than the previous file's.
                    pathTemp = String.Empty;
                    nomeArquivo = Path.GetFileName(arq.ArquivoPostado.FileName);

                    bibliotecaConAnx = new crm_TAB_BibliotecaConteudoAnexos();

                    bibliotecaConAnx.CodBibliotecaConteudo = anexo.CodBibliotecaConteudo;
                    bibliotecaConAnx.Descricao = arq.Descricao;
                    // Placeholder kept until the real stored name is known after the file is
                    // written.
                    bibliotecaConAnx.Arquivo = "ArquivoTemp";
                    bibliotecaConAnx.crm_TAB_BibliotecaConteudo = bibliotecaCon;

                    bibliotecaConAnx.Validar(TipoDeValidacao.Criacao, db);

                    db.crm_TAB_BibliotecaConteudoAnexos.Add(bibliotecaConAnx);
                    db.SaveChanges();

                    var path = new PathCliente(db.SessionUser.CodigoCliente);
                    var diretorio = path.CRMBibliotecaAnexos(bibliotecaConAnx.CodBibliotecaConteudo);

                    pathTemp = diretorio;

                    // The stored name is whatever SalvarArquivo returns, which may differ from the
                    // uploaded file name.
                    nomeArquivo = ArquivosHelper.SalvarArquivo(arq.ArquivoPostado, diretorio, nomeArquivo);
                    bibliotecaConAnx.Arquivo = nomeArquivo;

                    db.Entry(bibliotecaConAnx).State = System.Data.Entity.EntityState.Modified;

                    db.SaveChanges();
                }
            }
            catch (RegraDeNegocioException ex)
            {
                // Only business exceptions trigger this cleanup of the current file; the error is
                // rethrown with the same message, and other exception types pass through without
                // it.
                ArquivosHelper.DeletarArquivo(pathTemp, nomeArquivo, null);
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }
    }
}
