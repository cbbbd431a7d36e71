/*
 * Builds the CFOP configuration listing as an unexecuted query of MV_CFOP, projecting each table
 * row and then applying the sort the caller names. The context is either the one passed in or a
 * new one made by the constructor, and the query stays bound to it until the caller enumerates the
 * result.
 */
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.ConfiguracoesViews.CFOP.Entidades
{
    public class ConsultarCFOP
    {
        DataBaseEntities db;

        /// <summary>
        /// Construtor da classe.
        /// </summary>
        /// <param name="db">Contexto de entities.</param>
        public ConsultarCFOP(DataBaseEntities db = null)
        {
            // A passed context is reused so this query works on the same context as other classes
            // built with it; null creates a private one.
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Carregar a lista de CFOP.
        /// </summary>
        /// <param name="ordem">Ordem da lista.</param>
        /// <param name="direcaoOrdem">Direção da ordem.</param>
        /// <returns>Retorna uma lista do tipo IQueryable de CFOP.</returns>
        public IQueryable<MV_CFOP> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var query = (from c in db.TAB_ConfiguracaoIntegracaoCFOPViews
                         select new MV_CFOP
                         {
                             Cod = c.Cod,
                             CFOP = c.CFOP,
                             DescricaoOperacao = c.DescricaoOperacao
                         });

            // Only the exact keys CFOP and DescricaoOperacao honour the direction, for example
            // ordem "CFOP" with Descending gives OrderByDescending on CFOP.
            switch (ordem)
            {
                case "CFOP":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.CFOP);
                    else
                        query = query.OrderByDescending(x => x.CFOP);
                    break;

                case "DescricaoOperacao":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.DescricaoOperacao);
                    else
                        query = query.OrderByDescending(x => x.DescricaoOperacao);
                    break;

                // Any other key, including the empty default, sorts by CFOP ascending and ignores
                // direcaoOrdem, even though its default is Descending.
                default:
                    query = query.OrderBy(x => x.CFOP);
                    break;
            }

            return query;
        }
    }
}
