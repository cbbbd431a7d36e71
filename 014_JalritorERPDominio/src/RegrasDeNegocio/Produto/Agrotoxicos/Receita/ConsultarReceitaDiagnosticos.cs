/*
 * Keeps a DataBaseEntities context, reusing the caller's when one is given and otherwise creating
 * its own; no queries are defined.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita
{
    public class ConsultarReceitaDiagnosticos
    {
        private DataBaseEntities _db;
        
        public ConsultarReceitaDiagnosticos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
    }
}
