/*
 * Order status nested in ObjectPedido.situacao: a code and a name, plus the flags aprovado,
 * cancelado, final, padrao and notificar_comprador.
 */
namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class SituacaoResponse
    {
        public bool aprovado { get; set; }
        public bool cancelado { get; set; }
        public string codigo { get; set; }
        public bool final { get; set; }
        public int id { get; set; }
        public string nome { get; set; }
        public bool notificar_comprador { get; set; }
        public bool padrao { get; set; }
        public string resource_uri { get; set; }
    }
}
