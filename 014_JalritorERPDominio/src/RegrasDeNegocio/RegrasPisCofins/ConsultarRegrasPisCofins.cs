/*
 * Holds a DataBaseEntities context for querying Pis/Cofins rules. The constructor shares a context
 * passed in by the caller or creates its own, and no query method is declared yet.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Web;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RegrasPisCofins
{
    public class ConsultarRegrasPisCofins
    {
        private DataBaseEntities _db;        

        public ConsultarRegrasPisCofins(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }              
    }
}
