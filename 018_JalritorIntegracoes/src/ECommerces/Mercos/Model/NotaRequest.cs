/*
 * Faturamento body. Nullable fields drop out when null, so a deletion sends only excluido.
 */
namespace Jalritor.Integracoes.ECommerces.Mercos.Model
{
    internal class NotaRequest
    {
        public int? pedido_id { get; set; }
        public decimal? valor_faturado { get; set; }
        public string data_faturamento { get; set; }
        public string numero_nf { get; set; }
        public bool excluido { get; set; }
    }
}
