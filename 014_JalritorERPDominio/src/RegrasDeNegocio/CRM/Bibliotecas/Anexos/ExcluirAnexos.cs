/*
 * Deletes library attachments. Each row is removed after delete validation. Then either the change
 * is saved and the file deleted at once, or both are deferred and the file's full path is
 * returned. The list overload removes every row with saving deferred, saves once and returns the
 * paths, which a caller can pass to ExcluirArquivoDisco after the commit.
 */
using System;
using System.Collections.Generic;
using System.Data.Entity.Validation;
using System.Web;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Bibliotecas.Anexos
{
    public class ExcluirAnexos
    {
        private DataBaseEntities db;

        public ExcluirAnexos(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns String.Empty when it saves and deletes itself, and the file's full path when
        /// persisteEntidade is false.
        /// </summary>
        public String Excluir(Int32 codBibliotecaConteudoAnexo, Boolean persisteEntidade = true)
        {
            var bibliotecaConteudoAnexos = db.crm_TAB_BibliotecaConteudoAnexos.Find(codBibliotecaConteudoAnexo);

            if (bibliotecaConteudoAnexos == null)
                throw new RegraDeNegocioException("Arquivo não foi encontrado para realizar a exclusão.");

            bibliotecaConteudoAnexos.Validar(TipoDeValidacao.Delecao, db);

            db.crm_TAB_BibliotecaConteudoAnexos.Remove(bibliotecaConteudoAnexos);

            // The directory is built from the session's client code and the attachment's content
            // item; the removed entity still holds both values.
            var path = new PathCliente(db.SessionUser.CodigoCliente);
            var diretorio = path.CRMBibliotecaAnexos(bibliotecaConteudoAnexos.CodBibliotecaConteudo);

            var fileName = String.Empty;

            if (persisteEntidade)
            {
                // The save runs before the file deletion, so a failing save leaves the file on
                // disk.
                db.SaveChanges();
                ArquivosHelper.DeletarArquivo(diretorio, bibliotecaConteudoAnexos.Arquivo, null);
            }
            else
            {
                // Directory and file name are joined as they are, with no separator added.
                fileName = String.Format("{0}{1}", diretorio, bibliotecaConteudoAnexos.Arquivo);
            }

            return fileName;
        }

        public List<String> Excluir(List<Int32> listaCodBibliotecaConteudoAnexos, Boolean persisteEntidade = true)
        {
            var lista = new List<String>();

            // Every item is removed with saving off, so no file is deleted here even when
            // persisteEntidade is true; the returned paths must go to ExcluirArquivoDisco.
            foreach (var item in listaCodBibliotecaConteudoAnexos)
                lista.Add(Excluir(item, persisteEntidade: false));

            if (persisteEntidade)
                db.SaveChanges();

            return lista;
        }

        public void ExcluirArquivoDisco(List<String> listaArquivos)
        {
            foreach (var item in listaArquivos)
            {
                // Each entry is already a full path, so it is passed as the directory with an
                // empty file name.
                ArquivosHelper.DeletarArquivo(item, String.Empty, null);
            }
        }
    }
}
