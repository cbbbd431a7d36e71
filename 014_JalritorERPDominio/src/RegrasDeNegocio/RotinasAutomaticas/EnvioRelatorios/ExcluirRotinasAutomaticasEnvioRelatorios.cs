/*
 * Deletes a report-sending routine together with its filter parameter rows. If the Hangfire user
 * exists, it also removes the routine's scheduled job.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios.EnvioRelatoriosFiltrosParametros;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioRelatorios
{
	public class ExcluirRotinasAutomaticasEnvioRelatorios
	{
		public DataBaseEntities _db { get; set; }

		public ExcluirRotinasAutomaticasEnvioRelatorios(DataBaseEntities db = null)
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

		public void Excluir(int cod, bool persisteEntidade = true)
		{
			// This call keeps its default save, so the filter parameter rows are committed as
			// deleted even when persisteEntidade is false here.
			new ExcluirEnvioRelatoriosFiltrosParametros(_db).Excluir(cod);
			var configRotinasAutomaticasEnvioRelatorios = _db.TAB_RotinasAutomaticasEnvioRelatorios.Find(cod);
			_db.TAB_RotinasAutomaticasEnvioRelatorios.Remove(configRotinasAutomaticasEnvioRelatorios);

			if (persisteEntidade == true)
			{
				_db.SaveChanges();
			}

			// The job is removed by Cod whether or not the routine deletion itself was saved.
			bool usuarioJaCriadoHangFire = new UsuarioHangfire(_db).VerificaUsuarioExiste();
			if (usuarioJaCriadoHangFire)
			{
				new Jobs(_db).RemoveJobRotinasAutomaticasEnvioRelatorios(cod);
			}
		}
	}
}
