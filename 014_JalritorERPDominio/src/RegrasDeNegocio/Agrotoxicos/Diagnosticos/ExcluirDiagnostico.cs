/*
 * Deletes a diagnostic together with its integrations in one SaveChanges. The diagnostic is found
 * and validated first, then its integration rows are removed through
 * ExcluirDiagnosticosIntegracoes on the same context without saving. Only after that is the parent
 * removed and everything written at once.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos
{
    public class ExcluirDiagnostico
    {
        private DataBaseEntities _db;

        public ExcluirDiagnostico(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        public void Excluir(int codDiagnostico)
        {
            var diagToBeExcluded = _db.agrotoxico_TAB_Diagnosticos.Find(codDiagnostico);

            if (diagToBeExcluded == null)
                throw new RegraDeNegocioException("Diagnóstico não foi encontrado para realizar a exclusão.");

            // Validation runs before any removal, so a rejection leaves the context with nothing
            // marked for deletion.
            diagToBeExcluded.Validar(TipoDeValidacao.Excluir, _db);

            var codDiagIntegToBeExcluded = _db.agrotoxico_TAB_DiagnosticosIntegracoes.Where(integ => integ.CodDiagnosticos == codDiagnostico).Select(integ => integ.Cod).ToList();
            // The children share _db and are removed with saving off, so their deletions wait for
            // the single SaveChanges below.
            if (codDiagIntegToBeExcluded.Count() > 0)
                new ExcluirDiagnosticosIntegracoes(_db).Excluir(codDiagIntegToBeExcluded, false);

            _db.agrotoxico_TAB_Diagnosticos.Remove(diagToBeExcluded);

            _db.SaveChanges();
        }
    }
}
