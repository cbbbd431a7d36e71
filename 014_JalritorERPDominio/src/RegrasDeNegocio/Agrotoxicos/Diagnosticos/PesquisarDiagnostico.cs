/*
 * Loads a diagnostic entity by its key and throws RegraDeNegocioException when none exists, so
 * callers never receive null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelAgrotoxico;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Diagnosticos
{
    public class PesquisarDiagnostico
    {
        private DataBaseEntities _db;

        public PesquisarDiagnostico(DataBaseEntities db = null)
        {
            if (db != null)
                this._db = db;
            else
                this._db = new DataBaseEntities();
        }

        public agrotoxico_TAB_Diagnosticos Pesquisar(int cod)
        {
            // Find returns an entity already tracked by this context before querying the database.
            var entity = _db.agrotoxico_TAB_Diagnosticos.Find(cod);
            if (entity == null)
                throw new RegraDeNegocioException("Diagnóstico pesquisado não foi encontrado.");

            return entity;
        }
    }
}
