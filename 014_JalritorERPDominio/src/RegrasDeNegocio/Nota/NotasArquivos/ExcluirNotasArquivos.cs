/*
 * Removes note file attachments from the database and from disk. It either does both at once or
 * returns disk paths for the caller to delete after its own save. RetornaPath picks the user's
 * temporary folder for files without a note, otherwise the note's folder.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Web;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasArquivos
{
    public class ExcluirNotasArquivos
    {
        DataBaseEntities _db;

        public ExcluirNotasArquivos(DataBaseEntities db = null) {

            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public string Excluir(int codNotasArquivos, bool persisteEntidade = true) {

            TAB_NotasArquivos tabNotasArquivos = _db.TAB_NotasArquivos.Find(codNotasArquivos);

            if (tabNotasArquivos == null)
                throw new RegraDeNegocioException("Arquivo não foi encontrado para realizar a exclusão.");

            tabNotasArquivos.Validar(TipoDeValidacao.Excluir, _db);

            // A file with no note (CodNotas null) maps to 0, which selects the session user's
            // temporary folder.
            string path = RetornaPath(tabNotasArquivos.CodNotas.GetValueOrDefault());

            _db.TAB_NotasArquivos.Remove(tabNotasArquivos);

            string arquivoParaExcluir = string.Empty;

            // The save happens before the disk file is deleted, so a failed save leaves the file
            // in place. Without persisting, the full path is returned for ExcluirArquivoDisco to
            // use once the caller saves.
            if (persisteEntidade)
            {
                _db.SaveChanges();
                ArquivosHelper.DeletarArquivo(path, tabNotasArquivos.Arquivo);
            }
            else {
                arquivoParaExcluir = string.Format("{0}{1}", path, tabNotasArquivos.Arquivo);
            }

            return arquivoParaExcluir;
        }

        /// <summary>
        /// Builds, without running, the statement that deletes all of a note's file rows, and
        /// refills arquivos with their paths. Note 57 gives "DELETE FROM TAB_NotasArquivos WHERE
        /// CodNotas = 57". A non-positive key or a note without files returns an empty string and
        /// an empty list.
        /// </summary>
        public string RetornaSQLExcluirTodosArquivos(int codNotas, ref List<string> arquivos)
        {
            string sql = string.Empty;

            arquivos = new List<string>();

            if (codNotas <= 0)
                return sql;

            List<TAB_NotasArquivos> tabNotasArquivos = _db.TAB_NotasArquivos.Where(arq => arq.CodNotas == codNotas).ToList();

            if (tabNotasArquivos.Count <= 0)
                return sql;

            string path = RetornaPath(codNotas);

            foreach (var item in tabNotasArquivos)
                arquivos.Add(string.Format("{0}{1}", path, item.Arquivo));

            sql = "DELETE FROM TAB_NotasArquivos WHERE CodNotas = " + codNotas.ToString();

            return sql;
        }

        public void ExcluirArquivoDisco(List<string> arquivos) {
            foreach (var item in arquivos)
                ArquivosHelper.DeletarArquivo(item, string.Empty);
        }

        private string RetornaPath(int codNotas)
        {
            PathCliente pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);

            return codNotas == 0 ? pathCliente.NotasFolderTemp(_db.SessionUser.Cod) : pathCliente.NotasFolder(codNotas);
        }

        /// <summary>
        /// Deletes the user's temporary folder, mapped to a physical path, recursively. It then
        /// removes the user's file rows that have no note and saves.
        /// </summary>
        public void ExcluirArquivosTemp()
        {
            string dir = _db.Context.Server.MapPath(RetornaPath(0));

            if (Directory.Exists(dir))
                Directory.Delete(dir, true);

            IEnumerable<TAB_NotasArquivos> lstArqTemp = _db.TAB_NotasArquivos
                .Where(item => item.CodUsuarios == _db.SessionUser.Cod & item.CodNotas == null);

            _db.TAB_NotasArquivos.RemoveRange(lstArqTemp);
            _db.SaveChanges();
        }
    }
}
