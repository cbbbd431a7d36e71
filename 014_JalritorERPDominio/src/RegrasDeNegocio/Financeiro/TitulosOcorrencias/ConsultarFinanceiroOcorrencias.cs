/*
 * Builds a sortable query over the occurrence records, projected into the view model, for the
 * caller to filter, page or enumerate. Nothing runs against the database here. The projection and
 * the chosen OrderBy are composed onto the IQueryable, and they execute only when the caller
 * enumerates it, in the given or newly created context.
 */
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias.Entidades;
using System.Linq;
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.TitulosOcorrencias
{
    public class ConsultarFinanceiroOcorrencias
    {
        private DataBaseEntities db;
        public ConsultarFinanceiroOcorrencias(DataBaseEntities db = null)
        {
            if (db != null)
                this.db = db;
            else
                this.db = new DataBaseEntities();
        }
        /// <summary>
        /// ordem is matched exactly against the property names below. direcaoOrdem only matters for
        /// a recognised name, and any value other than Ascending sorts descending.
        /// </summary>
        public System.Linq.IQueryable<MV_FinanceiroOcorrencias> CarregarDados(string ordem = "", SortDirection direcaoOrdem = SortDirection.Descending)
        {
            // The projection never sets Editar, so it stays false on every returned item.
            var result = db.TAB_FinanceiroOcorrencias.Select(oc => new MV_FinanceiroOcorrencias()
            {
                Cod = oc.Cod,
                CodBancos = oc.CodBancos,
                CodFinanceiroTitulos = oc.CodFinanceiroTitulos,
                CodigoBarras = oc.CodigoBarras,
                Data = oc.Data,
                NossoNumero = oc.NossoNumero,
                Ocorrencia = oc.Ocorrencia,
            });
            // For example, ordem "Data" with Ascending returns the oldest first, while "Data" with
            // the default Descending returns the newest first.
            switch (ordem)
            {
                case "Cod":
                    if (direcaoOrdem == SortDirection.Ascending)
                        result = result.OrderBy(x => x.Cod);
                    else
                        result = result.OrderByDescending(x => x.Cod);
                    break;
                case "CodBancos":
                    if (direcaoOrdem == SortDirection.Ascending)
                        result = result.OrderBy(x => x.CodBancos);
                    else
                        result = result.OrderByDescending(x => x.CodBancos);
                    break;
                case "CodFinanceiroTitulos":
                    if (direcaoOrdem == SortDirection.Ascending)
                        result = result.OrderBy(x => x.CodFinanceiroTitulos);
                    else
                        result = result.OrderByDescending(x => x.CodFinanceiroTitulos);
                    break;
                case "CodigoBarras":
                    if (direcaoOrdem == SortDirection.Ascending)
                        result = result.OrderBy(x => x.CodigoBarras);
                    else
                        result = result.OrderByDescending(x => x.CodigoBarras);
                    break;
                case "Data":
                    if (direcaoOrdem == SortDirection.Ascending)
                        result = result.OrderBy(x => x.Data);
                    else
                        result = result.OrderByDescending(x => x.Data);
                    break;
                case "NossoNumero":
                    if (direcaoOrdem == SortDirection.Ascending)
                        result = result.OrderBy(x => x.NossoNumero);
                    else
                        result = result.OrderByDescending(x => x.NossoNumero);
                    break;
                case "Ocorrencia":
                    if (direcaoOrdem == SortDirection.Ascending)
                        result = result.OrderBy(x => x.Ocorrencia);
                    else
                        result = result.OrderByDescending(x => x.Ocorrencia);
                    break;
                // An empty or unknown ordem falls back to ascending Cod regardless of
                // direcaoOrdem. This includes a name in a different letter case, such as "cod". As
                // a result, the returned query is always ordered.
                default:
                    result = result.OrderBy(x => x.Cod);
                    break;
            }
            return result;
        }
    }
}
