/*
 * Deletes the filter parameter rows linked to report-sending routines: either all rows of one
 * routine, or all rows that use one custom filter parameter. Both methods load the matching rows
 * and mark them removed on the shared context. Passing persisteEntidade as false leaves the save
 * to the caller, so the removals commit together with the caller's other changes.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios.EnvioRelatoriosFiltrosParametros
{
	public class ExcluirEnvioRelatoriosFiltrosParametros
	{
		public DataBaseEntities _db { get; set; }

		public ExcluirEnvioRelatoriosFiltrosParametros(DataBaseEntities db = null)
		{
			if (db == null)
			{
				_db = new DataBaseEntities();
			}
			else
			{
				_db = db;
			}
		}

		public void Excluir(int codRotinasEnvioRelatorios, bool persisteEntidade = true)
		{
			// When no rows match, the list is empty and RemoveRange marks nothing, but SaveChanges
			// still runs if persisteEntidade is true.
			List<TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros> queryExclusao = _db.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros.Where(item => item.CodRotinasAutomaticasEnvioRelatorios == codRotinasEnvioRelatorios).ToList();

			_db.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros.RemoveRange(queryExclusao);

			if (persisteEntidade == true)
				_db.SaveChanges();
		}

		public void ExcluirFiltrosParametrosGeradorRelatorios(int codFiltrosParametros, bool persisteEntidade = true)
		{
			List<TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros> queryExclusao = _db.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros.Where(item => item.CodFiltrosParametrosPersonalizados == codFiltrosParametros).ToList();

			_db.TAB_RotinasAutomaticasEnvioRelatoriosFiltrosParametros.RemoveRange(queryExclusao);

			if (persisteEntidade == true)
				_db.SaveChanges();
		}
	}
}
