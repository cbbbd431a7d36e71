/*
 * Builds a sortable query over the activity configuration table, projecting each row to the flat
 * view model with the status description taken from its related status row. The query runs only
 * when enumerated, so the context in _db must still be open when the caller reads the result.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesAzureDevopsAtividades.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.ConfiguracoesAzureDevopsAtividades
{
    public class ConsultarConfiguracoesAzureDevopsAtividades
	{
		private DataBaseEntities _db;

		public ConsultarConfiguracoesAzureDevopsAtividades(DataBaseEntities db = null)
		{
			if (db != null)
				_db = db;
			else
				_db = new DataBaseEntities();
		}

		public IQueryable<Entidades.ConfiguracoesAzureDevopsAtividades> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
		{
			// CodAtividadesStatus is not projected, so every returned item carries 0 there.
			IQueryable<Entidades.ConfiguracoesAzureDevopsAtividades> tabela = _db.crm_TAB_ConfiguracoesAtividades.Select(ati => new Entidades.ConfiguracoesAzureDevopsAtividades
			{
				Cod = ati.Cod,
				Status = ati.crm_TAB_AtividadesStatus.Descricao,
				State = ati.State,
				CampoTextoInteracao = ati.CampoTextoInteracao
			});

			// Only these three exact names match; the empty default or any other text, such as
			// "Cod", takes the default case.
			switch (ordem)
			{
				case "Status":
					if (direcaoOrdem == SortDirection.Ascending)
						tabela = tabela.OrderBy(x => x.Status);
					else
						tabela = tabela.OrderByDescending(x => x.Status);
					break;

				case "State":
					if (direcaoOrdem == SortDirection.Ascending)
						tabela = tabela.OrderBy(x => x.State);
					else
						tabela = tabela.OrderByDescending(x => x.State);
					break;

				case "CampoTextoInteracao":
					if (direcaoOrdem == SortDirection.Ascending)
						tabela = tabela.OrderBy(x => x.CampoTextoInteracao);
					else
						tabela = tabela.OrderByDescending(x => x.CampoTextoInteracao);
					break;

				default:
					// The direction argument is ignored here; both keys sort ascending.
					tabela = tabela.OrderBy(x => x.Status).ThenBy(x => x.State);
					break;
			}

			return tabela;
		}
	}
}
