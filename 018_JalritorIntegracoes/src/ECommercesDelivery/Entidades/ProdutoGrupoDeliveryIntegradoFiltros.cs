/*
 * Filter for product group queries made of an API key and a search description.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoGrupoDeliveryIntegradoFiltros
    {
        public string ChaveAPIAnotaMeuPedido { get; set; }

        public string DescricaoPesquisa { get; set; }
    }
}
