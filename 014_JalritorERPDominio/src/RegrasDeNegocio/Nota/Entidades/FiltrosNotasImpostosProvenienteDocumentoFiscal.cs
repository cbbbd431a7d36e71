/*
 * Filter and sort options for tax-row lookups. Every key is nullable, so it can be left unset. The
 * sort direction uses the WebForms SortDirection enum.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Nota.Entidades
{
    public class FiltrosNotasImpostosProvenienteDocumentoFiscal
    {
        public int? Cod { get; set; }
        public int? CodUsuarios { get; set; }
        public int? CodNotas { get; set; }
        public string Ordem { get; set; }
        public System.Web.UI.WebControls.SortDirection? DirecaoOrdem { get; set; }
    };
}
