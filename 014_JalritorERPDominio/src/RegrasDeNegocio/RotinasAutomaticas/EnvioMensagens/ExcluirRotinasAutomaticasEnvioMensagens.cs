/*
 * Deletes one send-message routine configuration by key after its delete validation and saves the
 * change. It then removes the routine's Hangfire job, but only if the Hangfire user exists.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Hangfire;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens
{
	public class ExcluirRotinasAutomaticasEnvioMensagens
	{
		private DataBaseEntities _db;

		public ExcluirRotinasAutomaticasEnvioMensagens(DataBaseEntities db = null)
		{
			if (db != null)
			{
				_db = db;
			}
			else
			{
				_db = new DataBaseEntities();
			}
		}

		public void Excluir(int codConfiguracao)
		{
			var configRotinasAutomaticasEnvioMensagens = _db.TAB_RotinasAutomaticasEnvioMensagens.Find(codConfiguracao);
			// A key that matches no row is reported as a business error instead of being passed to
			// Remove.
			if (configRotinasAutomaticasEnvioMensagens == null)
				throw new RegraDeNegocioException("Configuração de envio de mensagens não encontrada para ser excluída.");

			configRotinasAutomaticasEnvioMensagens.Validar(TipoDeValidacao.Delete, _db);

			_db.TAB_RotinasAutomaticasEnvioMensagens.Remove(configRotinasAutomaticasEnvioMensagens);

			_db.SaveChanges();

			// The job is removed only after SaveChanges succeeds, so a failed delete leaves the
			// job in place. The removed entity instance still supplies the job's data.
			bool usuarioJaCriadoHangFire = new UsuarioHangfire(_db).VerificaUsuarioExiste();

			if (usuarioJaCriadoHangFire)
				new Jobs(_db).RemoveJobRotinaEnvioMensagens(configRotinasAutomaticasEnvioMensagens);
		}
	}
}
