/*
 * Search and paging filters for integrated products: description text, route, group, page size and
 * current page.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public  class ProdutoIntegradoFiltros
    {
        public string Descricao { get; set; }
        public string Rota { get; set; }
        public int CodProdutoGrupo { get; set; }
        public int RegistrosPorPagina { get; set; }
        public int PaginaCorrente { get; set; }
    }
}
