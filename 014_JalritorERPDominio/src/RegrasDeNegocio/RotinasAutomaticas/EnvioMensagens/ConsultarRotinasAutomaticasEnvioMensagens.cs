/*
 * Builds a deferred query of send-message routine configurations for listing, projected into view
 * models, and sorts it by a column name and direction. Nothing runs against the database until the
 * caller enumerates the result.
 */
using LinqKit;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens.Entidades;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.RotinasAutomaticas.EnvioMensagens
{
	public class ConsultarRotinasAutomaticasEnvioMensagens
	{
		/// <summary>
		/// Uses the context the caller passes in, so the query can share the caller's unit of work;
		/// a new context is created only when none is given.
		/// </summary>
		private DataBaseEntities _db;

		public ConsultarRotinasAutomaticasEnvioMensagens(DataBaseEntities db = null)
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

		public IQueryable<MV_ConsultaRotinasAutomaticasEnvioMensagens> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
		{
			// AsExpandable from LinqKit wraps the query so that expressions the caller composes
			// later can be expanded for the provider.
			var configRotinasAutomaticasEnvioMensagens = _db.TAB_RotinasAutomaticasEnvioMensagens
				.Select(cram => new MV_ConsultaRotinasAutomaticasEnvioMensagens()
				{
					Cod = cram.Cod,
					Descricao = cram.Descricao,
					DiasAnalise = cram.DiasAnalise,
					TipoRotina = cram.TipoRotina
				}).AsExpandable();

			// Only "Descricao" and "DiasAnalise" use the direction. Any other name, including the
			// empty default, sorts by Cod descending and ignores the direction.
			switch (ordem)
			{
				case "Descricao":
					if (direcaoOrdem == SortDirection.Ascending)
						configRotinasAutomaticasEnvioMensagens = configRotinasAutomaticasEnvioMensagens.OrderBy(x => x.Descricao);
					else
						configRotinasAutomaticasEnvioMensagens = configRotinasAutomaticasEnvioMensagens.OrderByDescending(x => x.Descricao);

					break;
				case "DiasAnalise":
					if (direcaoOrdem == SortDirection.Ascending)
						configRotinasAutomaticasEnvioMensagens = configRotinasAutomaticasEnvioMensagens.OrderBy(x => x.DiasAnalise);
					else
						configRotinasAutomaticasEnvioMensagens = configRotinasAutomaticasEnvioMensagens.OrderByDescending(x => x.DiasAnalise);

					break;
				default:
					configRotinasAutomaticasEnvioMensagens = configRotinasAutomaticasEnvioMensagens.OrderByDescending(x => x.Cod);

					break;
			}

			return configRotinasAutomaticasEnvioMensagens;
		}
	}
}
