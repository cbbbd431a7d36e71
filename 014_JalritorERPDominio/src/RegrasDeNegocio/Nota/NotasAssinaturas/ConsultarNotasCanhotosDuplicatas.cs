/*
 * Holds a database context, either the one passed in or a new one it creates itself. It declares
 * no members beyond the constructor.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.NotasAssinaturas
{
    public class ConsultarNotasCanhotosDuplicatas
    {
        DataBaseEntities _db;

        public ConsultarNotasCanhotosDuplicatas(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
    }
}
