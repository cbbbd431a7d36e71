/*
 * Reply for a created variation: its id, a nullable external id, its name, grade and resource_uri.
 */
namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class PostVariacaoResponse
    {
        public string grade { get; set; }
        public int id { get; set; }
        public int? id_externo { get; set; }
        public string nome { get; set; }
        public string resource_uri { get; set; }
    }
}
