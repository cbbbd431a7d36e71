/*
 * One product in a quote request; id carries Produto.ID as text and insurance_value its
 * ValorTotal.
 */
namespace Jalritor.Integracoes.MelhorEnvio.Model
{
    class Product
    {
        public string id { get; set; }

        public decimal width { get; set; }

        public decimal height { get; set; }

        public decimal length { get; set; }

        public decimal weight { get; set; }

        public decimal insurance_value { get; set; }

        public decimal quantity { get; set; }
    }
}
