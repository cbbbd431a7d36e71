/*
 * Builds the listing of SQL routines ordered by description, projecting each row to its code and
 * description.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.RotinasSQL.Entidades;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.RotinasSQL {
	public class ConsultaRotinasAutomaticasRotinasSQL {
		private DataBaseEntities _db;

		public ConsultaRotinasAutomaticasRotinasSQL(Repositorio.DataBaseEntities db = null) {
			if (db != null) _db = db;
			else _db = new DataBaseEntities();
		}

		public IQueryable<MV_ConsultaRotinasAutomaticasRotinasSQL> CarregarDados() {
			// The query is deferred: nothing runs until the caller enumerates it, so filters or
			// paging added later are still translated into the same SQL.
			IQueryable<MV_ConsultaRotinasAutomaticasRotinasSQL> listaTAB_RotinasAutomaticasRotinasSQL = _db.TAB_RotinasAutomaticasRotinasSQL.OrderBy(cons => cons.Descricao).Select(cons =>
				new MV_ConsultaRotinasAutomaticasRotinasSQL() {
					Cod = cons.Cod,
					Descricao = cons.Descricao
				});
			return listaTAB_RotinasAutomaticasRotinasSQL;
		}
	}
}
