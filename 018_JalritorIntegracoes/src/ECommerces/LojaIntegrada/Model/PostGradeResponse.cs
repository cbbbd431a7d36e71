/*
 * Reply to Grade.Post. Only id is read, and it becomes the entity's CodigoGradeIntegracao.
 */
namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class PostGradeResponse
    {
        public int id { get; set; }
        public int? id_externo { get; set; }
        public string nome { get; set; }
        public string nome_visivel { get; set; }
        public string resource_uri { get; set; }
        public object variacoes { get; set; }
    }
}
