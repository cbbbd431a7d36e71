/*
 * Paging input for listing grids: page size and current page.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class GradeFiltros
    {
        public int RegistrosPorPagina { get; set; }
        public int PaginaCorrente { get; set; }
    }
}
