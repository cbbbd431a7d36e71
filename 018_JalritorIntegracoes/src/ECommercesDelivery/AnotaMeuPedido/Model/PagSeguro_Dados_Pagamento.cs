/*
 * Declares an internal type whose only member is an empty public constructor.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido.Model
{
    internal class PagSeguro_Dados_Pagamento
    {
        public PagSeguro_Dados_Pagamento()
        {
        }
    }
}
