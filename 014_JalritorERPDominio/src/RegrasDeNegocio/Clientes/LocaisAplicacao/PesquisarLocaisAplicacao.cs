/*
 * Looks up one application location by key with Find on the context and returns the table entity
 * itself, or null when no row matches.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Clientes.LocaisAplicacao
{
    public class PesquisarLocaisAplicacao
    {
        private DataBaseEntities _db;

        public PesquisarLocaisAplicacao(DataBaseEntities db = null)
        {
            _db = db == null ? new DataBaseEntities() : db;
        }

        public TAB_ClientesLocaisAplicacao Pesquisar(int codLocaisAplicacao)
        {
            return _db.TAB_ClientesLocaisAplicacao.Find(codLocaisAplicacao);
        }
    }
}
