/*
 * Builds a sortable, unexecuted query of one project's news rows for display, taking the
 * responsible user's name from the linked contact record. The caller picks the sort column by name
 * and direction, and when the name is not recognised the newest items come first.
 */
using System.Linq;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{

    public class ConsultarProjetosNoticias
    {
		//construtor
		private DataBaseEntities _db;
		/// <summary>
		/// A context passed in is reused so the query runs in the caller's unit of work; otherwise
		/// the instance creates its own.
		/// </summary>
		public ConsultarProjetosNoticias(DataBaseEntities db = null)
		{
			if (db != null)
				_db = db;
			else
				_db = new DataBaseEntities();
		}

        public IQueryable<MV_ProjetosNoticias> CarregarDados(int codProjetos, string ordem = "", System.Web.UI.WebControls.SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending)
        {
            #region Query
            var consulta = _db.crm_TAB_ProjetosNoticias.Where(ntc => ntc.CodProjetos == codProjetos)
                .Select(ntc => new MV_ProjetosNoticias
                {
                    Cod = ntc.Cod,
                    UsuarioResponsavel = ntc.TAB_Contatos.Descricao,
                    Descricao = ntc.Descricao,
                    Texto = ntc.Texto,
                    DataCriacao = ntc.DataCriacao
                });
            #endregion

            #region Ordem
            // Names are matched exactly and case-sensitively, and Texto and Cod cannot be sorted
            // on. Any direction other than Ascending sorts descending.
            switch (ordem)
            {
                case "UsuarioResponsavel":
                    consulta = direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending ? consulta.OrderBy(x => x.UsuarioResponsavel) : consulta.OrderByDescending(x => x.UsuarioResponsavel);
                    break;
                case "Descricao":
                    consulta = direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending ? consulta.OrderBy(x => x.Descricao) : consulta.OrderByDescending(x => x.Descricao);
                    break;
                case "DataCriacao":
                    consulta = direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending ? consulta.OrderBy(x => x.DataCriacao) : consulta.OrderByDescending(x => x.DataCriacao);
                    break;
                // The fallback ignores direcaoOrdem: ordem "Texto" with Ascending still lists the
                // newest first by DataCriacao.
                default:
                    consulta = consulta.OrderByDescending(x => x.DataCriacao);
                    break;
            }
            #endregion

            return consulta;
        }
    }
}
