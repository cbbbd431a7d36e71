/*
 * Holds a database context for purchase-quote lookups, taking the one passed in or creating a new
 * one when none is given.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Externo
{
    public class ConsultarCotacaoCompraExterno
    {
        private DataBaseEntities _db;

        public ConsultarCotacaoCompraExterno(DataBaseEntities db = null)
        {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }
    }
}
