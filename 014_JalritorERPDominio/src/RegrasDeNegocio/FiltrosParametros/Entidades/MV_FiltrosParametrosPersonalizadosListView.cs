using System.Collections.Generic;
using System.Web.UI.WebControls;
using Jalritor.ERP.Dominio.RegrasDeNegocio.GeradorRelatorios.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.FiltrosParametros.Entidades
{
    /// <summary>
    /// The screen's list view of custom filters, with the cost centers and CRM products chosen
    /// in its grids, from which each filter's value is read.
    /// </summary>
    public class MV_FiltrosParametrosPersonalizadosListView
    {
        public ListView ListView { get; set; }
        public List<MV_CentrosCustoGridView> CentrosCustoGridItens { get; set; }
        public List<MV_ProdutosCRMGridView> ProdutosCRM { get; set; }
    }
}
