/*
 * Builds the listing of TAB_ConfiguradorGeralNCMFundoReformaRS rows as an unexecuted query of
 * MV_NCMFundoReformaRS holding Cod, NCM and CST, then sorts it by the column the caller names.
 * Nothing runs against the database until the caller enumerates the returned IQueryable.
 */
using System.Linq;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.NCMFundoReformaRS.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.NCMFundoReformaRS
{
    public class ConsultarNCMFundoReformaRS
    {
        DataBaseEntities db;

        /// <summary>
        /// Construtor da classe.
        /// </summary>
        /// <param name="db">Contexto de entities.</param>
        public ConsultarNCMFundoReformaRS(DataBaseEntities db = null)
        {
            // Reuses the given context, or creates a new one when none is passed.
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        /// <summary>
        /// Carregar a lista de NCM do fundo reforma.
        /// </summary>
        /// <param name="ordem">Ordem da lista.</param>
        /// <param name="direcaoOrdem">Direção da ordem.</param>
        /// <returns>Retorna uma lista do tipo IQueryable de NCM do fundo reforma.</returns>
        public IQueryable<MV_NCMFundoReformaRS> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var query = (from cf in db.TAB_ConfiguradorGeralNCMFundoReformaRS
                         select new MV_NCMFundoReformaRS
                         {
                             Cod = cf.Cod,
                             NCM = cf.NCM,
                             CST = cf.CST
                         });

            // Only the exact keys Cod and NCM are sortable with a direction; CST has no key, so
            // ordem "CST" falls to the default.
            switch (ordem)
            {
                case "Cod":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.Cod);
                    else
                        query = query.OrderByDescending(x => x.Cod);
                    break;

                case "NCM":
                    if (direcaoOrdem == SortDirection.Ascending)
                        query = query.OrderBy(x => x.NCM);
                    else
                        query = query.OrderByDescending(x => x.NCM);
                    break;

                // The fallback puts the highest Cod first and ignores direcaoOrdem, so ordem ""
                // with Ascending still gives OrderByDescending on Cod.
                default:
                    query = query.OrderByDescending(x => x.Cod);
                    break;
            }

            return query;
        }
    }
}
