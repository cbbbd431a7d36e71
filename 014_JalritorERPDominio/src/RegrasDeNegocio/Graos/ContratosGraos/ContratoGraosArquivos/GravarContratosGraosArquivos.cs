/*
 * Stores uploaded files for one grain contract, one row per file. Gravar resolves the contract
 * entity once, then handles each file in turn. It inserts a row with a placeholder name and saves
 * to get the generated Cod. It writes the file to the client's contract folder, named from that
 * Cod, then saves the row again with the real name. Each file is committed on its own, so a later
 * failure leaves earlier files saved.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ContratoGraosArquivos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Data.Entity;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ContratoGraosArquivos
{
    public class GravarContratosGraosArquivos
    {
        #region Properties

        DataBaseEntities _db;

        #endregion
        public GravarContratosGraosArquivos(DataBaseEntities db)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        #region Métodos

        public void Gravar(ContratosGraosArquivos contratosGraosArquivos)
        {
            string rootFolder = string.Empty;
            string fileName = string.Empty;

            try
            {
                TAB_ContratosGraosArquivos modelERPArquivos = new TAB_ContratosGraosArquivos();

                TAB_ContratosGraos modelERPContratosGraos;

                // Reuses the caller's entity and skips the lookup; otherwise it loads the contract
                // by CodContratosGraos, which leaves it null when none matches.
                if (contratosGraosArquivos.TAB_ContratosGraos == null)
                    modelERPContratosGraos = _db.TAB_ContratosGraos.Find(contratosGraosArquivos.CodContratosGraos);
                else
                    modelERPContratosGraos = contratosGraosArquivos.TAB_ContratosGraos;

                // A null Arquivos list throws NullReferenceException here, and the catch below
                // does not handle it.
                foreach (var arquivo in contratosGraosArquivos.Arquivos)
                {
                    modelERPArquivos = new TAB_ContratosGraosArquivos();

                    modelERPArquivos.CodContratosGraos = contratosGraosArquivos.CodContratosGraos;
                    modelERPArquivos.Descricao = arquivo.Descricao;
                    // This is a placeholder until the file is written, because the real name
                    // depends on the Cod assigned by the first save.
                    modelERPArquivos.Arquivo = "ArquivoTemp";
                    modelERPArquivos.TAB_ContratosGraos = modelERPContratosGraos;
                    modelERPArquivos.Validar(TipoDeValidacao.Cadastro, _db);

                    _db.TAB_ContratosGraosArquivos.Add(modelERPArquivos);
                    _db.SaveChanges(); // Para recuperar o Codigo de Contratos de Grãos Arquivos

                    var pathCliente = new PathCliente(_db.SessionUser.CodigoCliente);
                    rootFolder = pathCliente.ContratosGraosFolder(modelERPArquivos.CodContratosGraos);
                    // For example, a row saved with Cod 57 passes "57" to SalvarArquivo, and the
                    // name it returns replaces the placeholder.
                    fileName = ArquivosHelper.SalvarArquivo(arquivo.ArquivoPostado, rootFolder, modelERPArquivos.Cod.ToString());

                    modelERPArquivos.Arquivo = fileName;

                    // Marks the row as modified so that the second save writes the new Arquivo
                    // value.
                    _db.Entry(modelERPArquivos).State = EntityState.Modified;
                    _db.SaveChanges();

                    rootFolder = string.Empty;
                    fileName = string.Empty;
                }
            }
            catch (RegraDeNegocioException rnex)
            {
                // Deletes the file named by rootFolder and fileName, which hold only the current
                // item's stored file and are empty again once an item is saved, then rethrows
                // wrapping the original. Other exception types pass through without this cleanup.
                ArquivosHelper.DeletarArquivo(rootFolder, fileName, null);
                throw new RegraDeNegocioException(rnex.Message, rnex);
            }
        }

        #endregion
    }
}
