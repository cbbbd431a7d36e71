/*
 * Builds a sortable query over stored document messages, projected onto the view model with only
 * code, description and purpose filled in. The optional constructor context lets callers share one
 * context; without it the class creates its own. The query is not executed here, so callers can
 * still page or filter it before it is enumerated.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.MensagensDocumentos.Entidades;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.MensagensDocumentos
{
    public class ConsultarMensagensDocumentos
    {
        private DataBaseEntities _db;

        public ConsultarMensagensDocumentos(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        /// <summary>
        /// Sort keys must match exactly, including case. Any other value, including the empty
        /// default, sorts by Cod descending and ignores the direction. Example: ("Descricao",
        /// Ascending) lists A to Z, while ("cod", Ascending) falls to the default and lists the
        /// highest code first.
        /// </summary>
        public IQueryable<MV_MensagensDocumentos> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var queryMensagensDocumentos = _db.TAB_MensagensDocumentos.Select(md => new MV_MensagensDocumentos
            {
                Cod = md.Cod,
                Descricao = md.Descricao,
                Finalidade = md.Finalidade
            });

            switch (ordem)
            {
                case "Cod":
                    queryMensagensDocumentos = direcaoOrdem == SortDirection.Ascending ? queryMensagensDocumentos.OrderBy(x => x.Cod)
                                                                                       : queryMensagensDocumentos.OrderByDescending(x => x.Cod);
                    break;
                case "Descricao":
                    queryMensagensDocumentos = direcaoOrdem == SortDirection.Ascending ? queryMensagensDocumentos.OrderBy(x => x.Descricao)
                                                                                       : queryMensagensDocumentos.OrderByDescending(x => x.Descricao);
                    break;
                case "Finalidade":
                    queryMensagensDocumentos = direcaoOrdem == SortDirection.Ascending ? queryMensagensDocumentos.OrderBy(x => x.Finalidade)
                                                                                       : queryMensagensDocumentos.OrderByDescending(x => x.Finalidade);
                    break;
                default:
                    queryMensagensDocumentos = queryMensagensDocumentos.OrderByDescending(x => x.Cod);
                    break;
            }

            return queryMensagensDocumentos;
        }
    }
}
