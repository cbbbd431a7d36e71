/*
 * Builds a sortable query over currencies that is not executed here, projected onto the view model
 * with code, description and maximum bonus. The optional context is shared or created in the same
 * way as in the module's other routines.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Moedas.Entidades;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Moedas
{
    public class ConsultarMoeda
    {
        private DataBaseEntities db;

        public ConsultarMoeda(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }

        public IQueryable<MV_Moedas> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            var queryMoedas = db.TAB_Moedas.Select(mo => new MV_Moedas
            {
                Cod = mo.Cod,
                Descricao = mo.Descricao,
                BonificacaoMaxima = mo.BonificacaoMaxima ?? null
            });

            // Only "Cod" and "Descricao" are recognized, by exact match. Any other value sorts by
            // description ascending, whatever direction is passed. Example: ("Cod") with the
            // default direction gives the highest code first, because the parameter defaults to
            // Descending.
            switch(ordem)
            {
                case "Cod":
                    queryMoedas = direcaoOrdem == SortDirection.Ascending ? queryMoedas.OrderBy(x => x.Cod)
                                                                          : queryMoedas.OrderByDescending(x => x.Cod);
                    break;
                case "Descricao":
                    queryMoedas = direcaoOrdem == SortDirection.Ascending ? queryMoedas.OrderBy(x => x.Descricao)
                                                                          : queryMoedas.OrderByDescending(x => x.Descricao);
                    break;
                default:
                    queryMoedas = queryMoedas.OrderBy(x => x.Descricao);
                    break;
            }

            return queryMoedas;
        }
    }
}
