/*
 * Filter and sort options read by CarregarDados; a CodContratosGraos above zero restricts the
 * rows, and Ordem with DirecaoOrdem picks the ordering.
 */
using System.Web.UI.WebControls;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.ContratosGraos.ReferenciasContratosGraosCompraCPR.Entidades
{
    public class FiltrosReferenciasContratosGraosCompraCPR
    {
        public int Cod { get; set; }
        public int CodContratosGraos { get; set; }
        public string Ordem { get; set; }
        public SortDirection? DirecaoOrdem { get; set; }
    }
}
