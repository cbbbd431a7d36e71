/*
 * Builds an unexecuted query of one project's resources that exposes only code and description,
 * ordered by description.
 */
using System.Linq;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{

    public class ConsultarProjetosRecursos
    {
		//construtor
		private DataBaseEntities _db;
		/// <summary>
		/// A context passed in is reused; when none is given, the instance creates its own.
		/// </summary>
		public ConsultarProjetosRecursos(DataBaseEntities db = null)
		{
			if (db != null)
				_db = db;
			else
				_db = new DataBaseEntities();
		}

        public IQueryable<MV_ProjetosRecursos> CarregarDados(int codProjetos, string ordem = "", System.Web.UI.WebControls.SortDirection direcaoOrdem = System.Web.UI.WebControls.SortDirection.Descending)
        {
            #region Query
            var consulta = _db.crm_TAB_ProjetosRecursos.Where(rec => rec.CodProjetos == codProjetos)
                .Select(rec => new MV_ProjetosRecursos
                {
                    Cod = rec.Cod,
                    Descricao = rec.Descricao
                });
            #endregion

            #region Ordem
            // Only "Descricao" honours direcaoOrdem. Any other name, including the empty default,
            // sorts ascending, so the default Descending direction has no effect unless
            // "Descricao" is named.
            switch (ordem)
            {
                case "Descricao":
                    consulta = direcaoOrdem == System.Web.UI.WebControls.SortDirection.Ascending ? consulta.OrderBy(x => x.Descricao) : consulta.OrderByDescending(x => x.Descricao);
                    break;
                default:
                    consulta = consulta.OrderBy(x => x.Descricao);
                    break;
            }
            #endregion

            // The query is returned unexecuted and runs when the caller enumerates it.
            return consulta;
        }
    }
}
