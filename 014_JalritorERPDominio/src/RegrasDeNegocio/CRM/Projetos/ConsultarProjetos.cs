/*
 * Holds a database context, either the one passed in or a new one, and exposes no queries.
 */
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
	public class ConsultarProjetos
	{
		private DataBaseEntities _db;

		public ConsultarProjetos (DataBaseEntities db = null)
		{
			if (db != null)
				_db = db;
			else
				_db = new DataBaseEntities();
		}
	}
}
