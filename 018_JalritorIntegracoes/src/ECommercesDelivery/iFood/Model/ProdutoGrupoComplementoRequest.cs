/*
 * Complement group body with minimum and maximum quantities; merchantId is an int here, while
 * ProdutoGrupoRequest uses a string.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Model
{
    class ProdutoGrupoComplementoRequest
    {
        public int merchantId { get; set; }
        public string externalCode { get; set; }
        public int maxQuantity { get; set; }
        public int minQuantity { get; set; }
        public string name { get; set; }
        public int sequence { get; set; }
        public int order { get; set; }
    }
}
