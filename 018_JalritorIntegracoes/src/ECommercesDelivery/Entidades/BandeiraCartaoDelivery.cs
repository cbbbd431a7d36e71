/*
 * Pairs an API key string with one card-brand record. The constructor creates that record, so
 * Dados is non-null on a new instance and its fields can be set directly.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class BandeiraCartaoDelivery
    {
        public BandeiraCartaoDelivery()
        {
            Dados = new BandeiraCartaoDeliveryDados();
        }

        public string ChaveAPIAnotaMeuPedido { get; set; }

        public BandeiraCartaoDeliveryDados Dados { get; set; }
    }

    public class BandeiraCartaoDeliveryDados
    {
        public int CodBandeiraCartao {get; set; }

        public string Descricao { get; set; }

        public bool Ativo { get; set; }
    }
}
