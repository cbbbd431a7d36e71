/*
 * Looks up one report-sending routine by key, using the given context or a newly created one. Find
 * returns null when no row has that Cod.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios
{
	public class PesquisarRotinasAutomaticasEnvioRelatorios
	{
		public DataBaseEntities _db { get; set; }

		public PesquisarRotinasAutomaticasEnvioRelatorios(DataBaseEntities db = null)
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

		public TAB_RotinasAutomaticasEnvioRelatorios Pesquisar(int cod)
		{
			return _db.TAB_RotinasAutomaticasEnvioRelatorios.Find(cod);
		}
	}
}
