/*
 * Price holding the current value, the original value and a promotional flag.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Model
{
    class Preco
    {
        public decimal originalValue { get; set; }
        public bool promotional { get; set; }
        public decimal value { get; set; }
    }
}
