/*
 * Category body that ProdutoGrupo fills for create, update and the DELETED update; fields a call
 * does not set stay null or 0.
 */
using Jalritor.Integracoes.ECommercesDelivery.Entidades;

namespace Jalritor.Integracoes.ECommercesDelivery.iFood.Model
{
    class ProdutoGrupoRequest
    {
        public string merchantId { get; set; }
        public string availability { get; set; }
        public string name { get; set; }
        public int order { get; set; }
        public string template { get; set; }
        public string description { get; set; }
        public string externalCode { get; set; }
    }
}
