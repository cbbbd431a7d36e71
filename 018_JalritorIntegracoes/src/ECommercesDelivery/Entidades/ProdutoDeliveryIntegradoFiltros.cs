/*
 * Filter for product queries made of an API key and a search object holding a description, route
 * and group code. The constructor creates the search object, so Pesquisa is non-null on a new
 * instance.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoDeliveryIntegradoFiltros
    {
        public ProdutoDeliveryIntegradoFiltros()
        {
            Pesquisa = new ProdutoDeliveryIntegradoFiltrosPesquisa();
        }

        public string ChaveAPIAnotaMeuPedido { get; set; }

        public ProdutoDeliveryIntegradoFiltrosPesquisa Pesquisa { get; set; }
    }

    public class ProdutoDeliveryIntegradoFiltrosPesquisa
    {
        public string Descricao { get; set; }

        public string Rota { get; set; }

        /// <summary>
        /// Plain int, so an unset group code is zero.
        /// </summary>
        public int CodProdutoGrupo { get; set; }
    }
}
