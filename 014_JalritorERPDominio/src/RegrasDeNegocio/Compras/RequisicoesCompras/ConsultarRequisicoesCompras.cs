/*
 * Holds a DataBaseEntities context, supplied or created, for the purchase-requisition query class.
 * It declares no operations beyond construction.
 */
using System.Data.SqlClient;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.RequisicoesCompras
{
    public class ConsultarRequisicoesCompras
    {
        private DataBaseEntities _db;

        public ConsultarRequisicoesCompras(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
    }
}
