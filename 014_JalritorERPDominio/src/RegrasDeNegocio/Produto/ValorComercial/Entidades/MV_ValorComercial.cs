/*
 * Holds a product's current commercial value and its moving average.
 */
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.ValorComercial.Entidades
{
    public class MV_ValorComercial
    {
        public decimal ValorComercial { get; set; }
        public decimal ValorMedioComercial { get; set; }
    }
}
