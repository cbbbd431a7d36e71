/*
 * Finds the freight charge for a sale total among configured value ranges whose bounds are both
 * inclusive, returning null when no range covers the total.
 */
using Jalritor.ERP.Dominio.Repositorio;
using System.Linq;
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ConfiguradorGeral.Fretes
{
    public class CalcularValorFrete
    {

        private DataBaseEntities _db;

        public CalcularValorFrete(DataBaseEntities db = null)
        {
            if (db != null)
            {
                this._db = db;
            }
            else
            {
                this._db = new DataBaseEntities();
            }
        }

        public decimal? RetornaValorFrete(decimal valorTotalVenda, int codEmpresas)
        {
            var frete = _db.TAB_ConfiguradorFrete.Where(conf => conf.IntervaloFinalValor >= valorTotalVenda && conf.IntervaloInicialValor <= valorTotalVenda).ToList();

            if (frete.Count == 0)
                return null;

            var valorFrete = frete.Select(x => x.ValorFrete).FirstOrDefault();
            // Example: for a total of 150, a row 100–200 for company 3 at 8 and another row at 10
            // both match; codEmpresas 3 gives 8, while 0 or a company with no matching row keeps
            // the first row returned.
            if (codEmpresas > 0 && frete.Where(x => x.CodEmpresas == codEmpresas).Any())
                valorFrete = frete.Where(x => x.CodEmpresas == codEmpresas).Select(x => x.ValorFrete).FirstOrDefault();

            return valorFrete;
        }
    }
}
