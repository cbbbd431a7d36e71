/*
 * Keeps a database context for this partial class, using the one the caller passes or creating a
 * new one.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos
{
    public partial class ConsultaExtrato
    {
        private Repositorio.DataBaseEntities _db;

        public ConsultaExtrato(Repositorio.DataBaseEntities db)
        {
            // A null argument means no shared context, so the instance opens its own.
            if (db == null)
                _db = new Repositorio.DataBaseEntities();
            else
                _db = db;
        }
    }
}
