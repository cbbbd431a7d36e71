/*
 * Deletes one attachment of a grain CPR contract after its delete validation. It then either saves
 * and removes the file from disk, or leaves both steps to the caller and returns the file's path.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraosCPR.ContratoGraosCPRArquivos {

    using Repositorio;
    using Repositorio.ModelERP;
    using Util;
    using Util.UI;
    using Util.UI.Mensagens.Exception;

    public class ExcluirContratosGraosCPRArquivos {

        #region Propriedades

        private DataBaseEntities db;

        #endregion

        #region Construtors

        public ExcluirContratosGraosCPRArquivos(DataBaseEntities db = null) {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        #endregion

        #region Excluir

        public string Excluir(int codContratosGraosCPRArquivos, bool persisteEntidade = true) {
            var entidade = db.TAB_ContratosGraosCPRArquivos.Find(codContratosGraosCPRArquivos);

            // A missing key raises a business-rule error.
            if (entidade == null)
                throw new RegraDeNegocioException("Arquivo não foi encontrado para realizar a exclusão.");

            entidade.Validar(TipoDeValidacao.Excluir, db, true);

            db.TAB_ContratosGraosCPRArquivos.Remove(entidade);

            var prtCliente = new PathCliente(db.SessionUser.CodigoCliente);
            string pathArquivo = prtCliente.ContratosGraosCPRFolder(entidade.CodContratosGraosCPR);

            string arquivoPath = string.Empty;
            // The save runs before the file is deleted, so a failed SaveChanges leaves the file on
            // disk. When persisteEntidade is false, folder and name are joined as-is and returned
            // for the caller to delete after its own save.
            if (persisteEntidade) {
                db.SaveChanges();
                ArquivosHelper.DeletarArquivo(pathArquivo, entidade.Arquivo);
            }
            else {
                arquivoPath = string.Format("{0}{1}", pathArquivo, entidade.Arquivo);
            }

            return arquivoPath;
        }

        #endregion

    }

}
