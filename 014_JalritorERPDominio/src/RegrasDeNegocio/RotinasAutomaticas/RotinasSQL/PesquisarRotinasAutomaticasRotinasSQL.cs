/*
 * Loads one SQL routine by code through Find, throwing a business error that asks the user to
 * search again when no row matches.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.RotinasSQL {
    public class PesquisarRotinasAutomaticasRotinasSQL {

        /// <summary>
        /// Can be shared with the save and delete classes, so lookups see the changes that context
        /// is tracking.
        /// </summary>
        private DataBaseEntities _db;

        public PesquisarRotinasAutomaticasRotinasSQL(Repositorio.DataBaseEntities db = null) {
            if (db != null) _db = db;
            else _db = new DataBaseEntities();
        }

        public TAB_RotinasAutomaticasRotinasSQL Pesquisar(int codRotinaSQL) {
            TAB_RotinasAutomaticasRotinasSQL tabRotinasAutomaticasRotinasSQL = _db.TAB_RotinasAutomaticasRotinasSQL.Find(codRotinaSQL);
            if (tabRotinasAutomaticasRotinasSQL == null) throw new RegraDeNegocioException("Rotina sql não encontrada, realize a pesquisa novamente.");
            return tabRotinasAutomaticasRotinasSQL;
        }
    }
}
