/*
 * Paging input for listing the types of one grid, which is selected by CodigoGradeIntegracao.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class GradeTipoFiltros
    {
        public int CodigoGradeIntegracao { get; set; }
        public int RegistrosPorPagina { get; set; }
        public int PaginaCorrente { get; set; }
    }
}
