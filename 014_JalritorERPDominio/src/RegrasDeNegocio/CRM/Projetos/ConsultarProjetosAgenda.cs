/*
 * Builds a deferred query of one project's agenda entries, each projected with its responsible
 * contact's description, its text and its start and end times, and ordered by start time.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
	public class ConsultarProjetosAgenda
	{
		private DataBaseEntities _db;

		public ConsultarProjetosAgenda(DataBaseEntities db = null)
		{
			if (db != null)
				_db = db;
			else
				_db = new DataBaseEntities();
		}

		public IQueryable<MV_ProjetosAgenda> CarregarDados(int codProjetos, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
		{
			IQueryable<MV_ProjetosAgenda> tabela = _db.crm_TAB_ProjetosAgenda.Where(agenda => agenda.CodProjetos == codProjetos)
				.Select(agenda => new MV_ProjetosAgenda
				{
					Cod = agenda.Cod,
					
					Responsavel = agenda.TAB_Contatos.Descricao,
					Descricao = agenda.Descricao,
					DataHoraInicio = agenda.DataHoraInicio,
					DataHoraFim = agenda.DataHoraFim,					
				});

			switch (ordem)
			{
				// Only this name is recognized; the end time stays ascending as a tiebreak even
				// when the start time sorts descending.
				case "DataHoraInicio":
					if (direcaoOrdem == SortDirection.Ascending)
						tabela = tabela.OrderBy(x => x.DataHoraInicio).ThenBy(x => x.DataHoraFim);
					else
						tabela = tabela.OrderByDescending(x => x.DataHoraInicio).ThenBy(x => x.DataHoraFim);
					break;

				default:
					// Any other ordem, including the empty default, sorts ascending by start then
					// end, whatever direction is passed.
					tabela = tabela.OrderBy(x => x.DataHoraInicio).ThenBy(x => x.DataHoraFim);
					break;
			}

			return tabela;
		}
	}

}
