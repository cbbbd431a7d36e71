/*
 * Deletes an SQL routine by code, validating the deletion first, and then removes its Hangfire
 * job.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.RotinasSQL.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.RotinasSQL {
	public class ExcluirRotinasAutomaticasRotinasSQL {
		private DataBaseEntities _db;

		public ExcluirRotinasAutomaticasRotinasSQL(Repositorio.DataBaseEntities db = null) {
			if (db != null) _db = db;
			else _db = new DataBaseEntities();
		}

		public void Excluir(int codRotinaSQL) {
			TAB_RotinasAutomaticasRotinasSQL tabRotinasAutomaticasRotinasSQL = _db.TAB_RotinasAutomaticasRotinasSQL.Find(codRotinaSQL);
			if (tabRotinasAutomaticasRotinasSQL == null)
				throw new RegraDeNegocioException("Rotina sql não encontrada para ser excluída. Verifique!");

			tabRotinasAutomaticasRotinasSQL.Validar(TipoDeValidacao.Excluir, _db);

			_db.TAB_RotinasAutomaticasRotinasSQL.Remove(tabRotinasAutomaticasRotinasSQL);
			// Saves at once, with no option to defer, so the row is already gone before the job is
			// touched.
			_db.SaveChanges();
			// The job is removed only when the Hangfire user check passes; otherwise the deletion
			// still stands and no warning is raised.
			if (new UsuarioHangfire(_db).VerificaUsuarioExiste()) new Jobs(_db).RemoveJobRotinaSQL(codRotinaSQL);
		}
	}
}
