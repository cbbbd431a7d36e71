/*
 * Looks up a TAB_Reinf by its key, using a supplied or newly created context. If no row exists it
 * throws RegraDeNegocioException, so callers never receive null.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.REINF
{
    public class PesquisarReinf
    {
        private DataBaseEntities _db;
        public PesquisarReinf(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public TAB_Reinf Pesquisar(int cod)
        {
            TAB_Reinf r = _db.TAB_Reinf.Find(cod);
            if (r == null) throw new RegraDeNegocioException("Registro pesquisado não foi encontrado.");

            return r;
        }
    }
}
