/*
 * Stores each uploaded file of a contract. For each file it inserts a row with a placeholder name
 * and saves to get the row's generated Cod. It then writes the upload into the client's folder for
 * that contract under that Cod and saves the row again with the returned file name. A
 * business-rule failure deletes the current item's stored file and rethrows.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraosCPR.ContratoGraosCPRArquivos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI;
using static Jalritor.Util.UI.ArquivosHelper;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraosCPR.ContratoGraosCPRArquivos
{
    public class GravarContratosGraosCPRArquivos
    {
        private DataBaseEntities _db;

        public GravarContratosGraosCPRArquivos(DataBaseEntities db)
        {
            if (db != null) _db = db; else _db = new DataBaseEntities();
        }

        public void Gravar(ContratosGraosCPRArquivos contratosGraosCPRArquivos)
        {
            string PathNomeArquivo = string.Empty;
            string Arquivo = string.Empty;
            try
            {

                TAB_ContratosGraosCPRArquivos contratosGraosCPRArquivo = new TAB_ContratosGraosCPRArquivos();
                // The loaded entity is reused when given; otherwise Find looks it up by code and
                // yields null when no such contract exists.
                var contrato = contratosGraosCPRArquivos.TAB_ContratosGraosCPR ?? _db.TAB_ContratosGraosCPR.Find(contratosGraosCPRArquivos.CodContratosGraosCPR);

                // An empty list stores nothing; each item is committed before the next begins, so
                // earlier items stay saved if a later one fails.
                foreach (var arquivo in contratosGraosCPRArquivos.Arquivos)
                {
                    contratosGraosCPRArquivo = new TAB_ContratosGraosCPRArquivos
                    {
                        CodContratosGraosCPR = contratosGraosCPRArquivos.CodContratosGraosCPR,
                        Descricao = arquivo.Descricao,
                        Arquivo = "ArquivoTemp",
                        TAB_ContratosGraosCPR = contrato,
                    };
                    contratosGraosCPRArquivo.Validar(TipoDeValidacao.SavingChanges, _db, true);

                    _db.TAB_ContratosGraosCPRArquivos.Add(contratosGraosCPRArquivo);
                    // This first save generates Cod, which the file is named after below.
                    _db.SaveChanges();

                    var cliente = new PathCliente(_db.SessionUser.CodigoCliente);

                    PathNomeArquivo = cliente.ContratosGraosCPRFolder(contratosGraosCPRArquivo.CodContratosGraosCPR);
                    Arquivo = ArquivosHelper.SalvarArquivo(arquivo.ArquivoPostado, PathNomeArquivo, contratosGraosCPRArquivo.Cod.ToString());
                    contratosGraosCPRArquivo.Arquivo = Arquivo;
                    // Marking the row modified makes the second save write the real file name over
                    // the placeholder.
                    _db.Entry(contratosGraosCPRArquivo).State = System.Data.Entity.EntityState.Modified;
                    _db.SaveChanges();
                    // Clearing these keeps a failure on the next item from deleting this item's
                    // committed file.
                    PathNomeArquivo = string.Empty;
                    Arquivo = string.Empty;
                }

            }
            catch (RegraDeNegocioException ex)
            {
                // These hold only the current item's stored file, and stay empty when the error
                // comes before that file is stored.
                ArquivosHelper.DeletarArquivo(PathNomeArquivo, Arquivo);

                // Only the message and inner exception carry over; rows already saved, including
                // one still holding the placeholder name, are not removed here.
                throw new RegraDeNegocioException(ex.Message, ex);
            }
        }

    }
}
