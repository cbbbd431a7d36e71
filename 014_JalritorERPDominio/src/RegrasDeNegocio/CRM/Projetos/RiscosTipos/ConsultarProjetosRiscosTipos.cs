/*
 * Builds a sortable query of project risk types, projecting each table row into a
 * ProjetosRiscosTipos with code, description, level and colour. The query is returned unexecuted,
 * so the caller decides when it runs and may add filters or paging first.
 */
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.RiscosTipos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.CRM.Projetos.RiscosTipos
{
    public class ConsultarProjetosRiscosTipos
    {
        private DataBaseEntities _db { get; set; }
        public ConsultarProjetosRiscosTipos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }
        /// <summary>
        /// ordem is matched case-sensitively against "Descricao" and "Nivel". direcaoOrdem affects
        /// only those two, so "Nivel" with Ascending sorts by level from low to high.
        /// </summary>
        public IQueryable<ProjetosRiscosTipos> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var query = _db.crm_TAB_ProjetosRiscosTipos.Select(tipo => new ProjetosRiscosTipos()
            {
                Cod = tipo.Cod,
                Descricao = tipo.Descricao,
                Nivel = tipo.Nivel,
                Cor = tipo.Cor,
            });

            switch (ordem)
            {
                case "Descricao":
                    query = direcaoOrdem == SortDirection.Ascending
                        ? query.OrderBy(x => x.Descricao)
                        : query.OrderByDescending(x => x.Descricao);
                    break;
                case "Nivel":
                    query = direcaoOrdem == SortDirection.Ascending
                        ? query.OrderBy(x => x.Nivel)
                        : query.OrderByDescending(x => x.Nivel);
                    break;
                // An empty, unknown or differently cased ordem, such as the default "" or "Cor",
                // sorts by description ascending whatever direcaoOrdem says.
                default:
                    query = query.OrderBy(x => x.Descricao);
                    break;
            }
          
            return query;
        }
    }
}
