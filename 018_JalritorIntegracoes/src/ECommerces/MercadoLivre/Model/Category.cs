/*
 * Category id and name, the element type of CategoryResponse's child and path lists.
 */
namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class Category
    {
        public string id { get; set; }
        public string name { get; set; }
    }
}
