/*
 * Grid sort request for component lists: the sort key in Ordem and its direction as a Web Forms
 * SortDirection.
 */
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.ProdutosComponentes.Entidades
{
    public class MV_FiltrosOrdenacaoGridProdutosComponentes
    {
        public string Ordem { get; set; }
        public SortDirection DirecaoOrdem { get; set; }
    }
}
