/*
 * Looks up one Fusion routine by primary key, using the context passed to or created by the
 * constructor. It returns the entity, or throws RegraDeNegocioException when no row has that code.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Fusion
{
    public class PesquisarRotinasAutomaticasFusion
    {
        private DataBaseEntities _db;

        public PesquisarRotinasAutomaticasFusion(DataBaseEntities db = null)
        {
            if (db != null) this._db = db;
            else this._db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasFusion Pesquisar(int cod)
        {
            TAB_RotinasAutomaticasFusion rotinasAutomaticasFusion = this._db.TAB_RotinasAutomaticasFusion.Find(cod);

            // This method never returns null, so callers can use the result directly.
            if (rotinasAutomaticasFusion == null)
                throw new RegraDeNegocioException("Configuração de integração Fusion não encontrada, realize a pesquisa novamente.");

            return rotinasAutomaticasFusion;
        }
    }
}
