/*
 * Deletes one grain contract file record and its stored file. Excluir finds the row, validates it
 * for deletion and marks it removed. It then either commits and deletes the file itself, or leaves
 * both steps to the caller and returns the file's path.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ContratoGraosArquivos
{
    public class ExcluirContratosGraosArquivos
    {
        #region Properties

        DataBaseEntities db;

        #endregion

        #region Contrutores
        public ExcluirContratosGraosArquivos(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        #endregion

        public string Excluir(int codContratosGraosArquivos, bool persisteEntidade = true)
        {
            TAB_ContratosGraosArquivos modelERPArq = db.TAB_ContratosGraosArquivos.Find(codContratosGraosArquivos);

            // A missing Cod fails as a business-rule error before anything is marked for removal.
            if (modelERPArq == null)
                throw new RegraDeNegocioException("Arquivo não foi encontrado para realizar a exclusão.");

            modelERPArq.Validar(TipoDeValidacao.Exclusao, db);

            db.TAB_ContratosGraosArquivos.Remove(modelERPArq);

            PathCliente pathCLiente = new PathCliente(db.SessionUser.CodigoCliente);

            string rootFolder = pathCLiente.ContratosGraosFolder(modelERPArq.CodContratosGraos); // Diretório Base dos Arquivos para Download
            string diretorioFisico = string.Empty;

            // Saving before deleting means a failed save throws and leaves the file on disk; on
            // success the method returns an empty string.
            if (persisteEntidade)
            {
                db.SaveChanges();

                //excluindo o fisico
                ArquivosHelper.DeletarArquivo(rootFolder, modelERPArq.Arquivo, null);
            }
            else
            {
                // Nothing is saved on this path; the caller must call SaveChanges and delete this
                // path, which joins folder and name with no separator added.
                diretorioFisico = $"{rootFolder}{modelERPArq.Arquivo}";
            }

            return diretorioFisico;
        }
    }
}
