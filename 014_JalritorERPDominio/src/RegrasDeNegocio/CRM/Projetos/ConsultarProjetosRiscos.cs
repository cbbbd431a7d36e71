/*
 * Builds a query listing the risks of one project, each joined to its risk type to take the type's
 * description and colour, then orders it by a column name and direction passed in. The query is
 * returned unexecuted, so callers can page or filter it further before it reaches the database.
 */
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.Entidades;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelCRM;
using System.Linq;
using System.Linq.Expressions;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos
{
    public class ConsultarProjetosRiscos
    {
        private DataBaseEntities _db;

        /// <summary>
        /// A context passed in is shared, so the query runs in the caller's unit of work; with
        /// none, the class creates its own.
        /// </summary>
        public ConsultarProjetosRiscos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public IQueryable<MV_ProjetosRiscos> CarregarDados(int codProjetos, string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // Inner join: a risk whose type code matches no type row is left out of the result.
            var dados = _db.crm_TAB_ProjetosRiscos.Join(_db.crm_TAB_ProjetosRiscosTipos, risco => risco.CodProjetosRiscosTipos, riscoTipo => riscoTipo.Cod, (risco, riscoTipo) => new { risco, riscoTipo })
                .Where(h => h.risco.CodProjetos == codProjetos)
                .Select(h => new MV_ProjetosRiscos
                {
                    Cod = h.risco.Cod,
                    Descricao = h.risco.Descricao,
                    Cor = h.riscoTipo.Cor,
                    RiscoTipo = h.riscoTipo.Descricao,
                    RiscoSuperado = h.risco.RiscoSuperado
                });

            switch (ordem)
            {
                case "Descricao":
                    dados = (direcaoOrdem == SortDirection.Ascending) ? dados.OrderBy(x => x.Descricao) : dados.OrderByDescending(x => x.Descricao);
                    break;
                case "RiscoTipo":
                    dados = (direcaoOrdem == SortDirection.Ascending) ? dados.OrderBy(x => x.RiscoTipo) : dados.OrderByDescending(x => x.RiscoTipo);
                    break;
                case "RiscoSuperado":
                    dados = (direcaoOrdem == SortDirection.Ascending) ? dados.OrderBy(x => x.RiscoSuperado) : dados.OrderByDescending(x => x.RiscoSuperado);
                    break;
                // An empty or unknown column name sorts by description ascending and ignores the
                // requested direction, so a default call sorts ascending despite its Descending
                // default.
                default:
                    dados = dados.OrderBy(x => x.Descricao);
                    break;
            }
            return dados;
        }
    }
}
