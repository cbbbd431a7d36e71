using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes.TermoAditivo.TermoAditivoLotes
{
    /// <summary>
    /// This class is internal to the assembly. When null is passed, a new context is created.
    /// </summary>
    class PesquisarTermoAditivoLotes
    {
        private readonly DataBaseEntities _db;
        public PesquisarTermoAditivoLotes(DataBaseEntities db)
        {
            _db = db ?? new DataBaseEntities();
        }
    }
}
