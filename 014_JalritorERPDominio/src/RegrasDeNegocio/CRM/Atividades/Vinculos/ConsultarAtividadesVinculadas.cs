/*
 * Holds the database context for looking up linked activities, given by the caller or created
 * here.
 */
using System.Web;
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Atividades.Vinculos
{
    public class ConsultarAtividadesVinculadas
    {
        /// <summary>
        /// Set once in the constructor and never null afterwards.
        /// </summary>
        private DataBaseEntities _db;

        public ConsultarAtividadesVinculadas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
    }
}
