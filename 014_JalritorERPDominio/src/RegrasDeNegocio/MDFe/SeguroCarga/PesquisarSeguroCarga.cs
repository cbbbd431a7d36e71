/*
 * Looks up one cargo insurance row by key through a passed-in or new context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MDFe.SeguroCarga
{
    public class PesquisarSeguroCarga
    {
        private DataBaseEntities _db;
        public PesquisarSeguroCarga(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Returns the row with that key, or null when none exists; Find checks entities the
        /// context already tracks before querying.
        /// </summary>
        public TAB_MDFeSeguroCarga Pesquisar(int Cod)
        {
            return _db.TAB_MDFeSeguroCarga.Find(Cod);
        }
    }
}
