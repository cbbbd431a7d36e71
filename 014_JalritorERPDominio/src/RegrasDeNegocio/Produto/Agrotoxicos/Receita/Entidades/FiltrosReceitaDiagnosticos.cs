/*
 * Filter values for querying receipt diagnostics; both are nullable, so either can be left unset.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Agrotoxicos.Receita.Entidades
{
    public class FiltrosReceitaDiagnosticos
    {
        public int? CodReceita { get; set; }
        public int? CodUsuarios { get; set; }
    }
}
