/*
 * A category as returned by Mercos, with an optional parent category id for nesting.
 */
namespace Jalritor.Integracoes.ECommerces.Mercos.Model
{
    internal class CategoriaResponse
    {
        public int id { get; set; }
        public string nome { get; set; }
        public string ultima_alteracao { get; set; }
        public bool excluido { get; set; }
        public int? categoria_pai_id { get; set; }
    }
}
