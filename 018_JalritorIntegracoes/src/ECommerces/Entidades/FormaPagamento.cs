/*
 * A payment method as an Id and description pair, both strings.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class FormaPagamento
    {
        public string Id { get; set; }
        public string Descricao { get; set; }


    }
}
