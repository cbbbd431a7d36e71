/*
 * Deletes automatic-routine log rows by code, one at a time or in a batch, validating each for
 * deletion and saving only when asked.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.Logs {
	public class ExcluirRotinasAutomaticasLog {
		private DataBaseEntities _db;

		public ExcluirRotinasAutomaticasLog(Repositorio.DataBaseEntities db = null) {
			if (db != null) _db = db;
			else _db = new DataBaseEntities();
		}

		public void Excluir(int codLog, bool persisteEntidade) {
			TAB_RotinasAutomaticasLog tabRotinasAutomaticasLog = _db.TAB_RotinasAutomaticasLog.Find(codLog);
			if (tabRotinasAutomaticasLog == null)
				throw new RegraDeNegocioException("Log da Rotina Lançamento de CTE não encontrada para ser excluída. Verifique!");

			tabRotinasAutomaticasLog.Validar(TipoDeValidacao.Excluir, _db);

			_db.TAB_RotinasAutomaticasLog.Remove(tabRotinasAutomaticasLog);
			if (persisteEntidade) _db.SaveChanges();
		}

		public void Excluir(List<int> codigosLog, bool persisteEntidade) {
			foreach (int codLog in codigosLog) {
				// Each code is removed without saving, and one SaveChanges then writes the batch;
				// a missing code throws midway and leaves earlier removals pending and unsaved in
				// the context.
				Excluir(codLog, false);
			}
			if (persisteEntidade) _db.SaveChanges();
		}
	}
}
