/*
 * Deletes project file records along with their files on disk, which sit under the client's folder
 * for that project. Files are deleted from disk only after SaveChanges. When saving is deferred,
 * the full paths are returned so the caller can save the shared context and then pass them to
 * ExcluirArquivoDisco.
 */
using System.Web;
using System.Collections.Generic;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{

    public class ExcluirProjetosArquivos
    {
        //construtor
        private DataBaseEntities _db;
        public ExcluirProjetosArquivos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns an empty string when it saves and deletes the file itself, or the
        /// folder-plus-file path when persisteEntidade is false.
        /// </summary>
        public string Excluir(int codProjetosArquivos, bool persisteEntidade = true)
        {
            crm_TAB_ProjetosArquivos _entidade = _db.crm_TAB_ProjetosArquivos.Find(codProjetosArquivos);
            if (_entidade == null) throw new RegraDeNegocioException("Arquivo não foi encontrado para realizar a exclusão.");

            #region Validação
            // Validation runs before Remove, so a rejected deletion never marks the row as
            // removed.
            _entidade.Validar(TipoDeValidacao.Delete, _db, true);
            #endregion Validação

            _db.crm_TAB_ProjetosArquivos.Remove(_entidade);

            var pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);
            var folderParaDeletar = pathCliente.CRMProjetosArquivos(_entidade.CodProjetos);

            var caminhoArquivoBloqueado = string.Empty;

            // The row is saved before the file is deleted, so a failing save leaves the file on
            // disk.
            if (persisteEntidade)
            {
                _db.SaveChanges();
                ArquivosHelper.DeletarArquivo(folderParaDeletar, _entidade.Arquivo);
            }
            else
            {
                caminhoArquivoBloqueado = string.Format("{0}{1}", folderParaDeletar, _entidade.Arquivo);
            }

            return caminhoArquivoBloqueado;
        }

        public List<string> Excluir(List<int> listaCodProjetosArquivos, bool persisteEntidade = true)
        {
            List<string> listaArquivosBloqueados = new List<string>();
            foreach (var cod in listaCodProjetosArquivos)
            {
                // Each item defers its save and returns its path, and the single SaveChanges below
                // commits every removal before any file is deleted.
                listaArquivosBloqueados.Add(Excluir(cod, false));
            }

            if (persisteEntidade)
            {
                _db.SaveChanges();
                ExcluirArquivoDisco(listaArquivosBloqueados);
            }

            return listaArquivosBloqueados;
        }

        public void ExcluirArquivoDisco(List<string> listaArquivos)
        {
            foreach (var caminho in listaArquivos)
            {
                ArquivosHelper.DeletarArquivo(caminho, string.Empty);
            }
        }
    }
}
