/*
 * A category with its direct children and the chain of categories from the root down to it; both
 * lists start empty, so they can be iterated without a null check when the keys are absent.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.MercadoLivre.Model
{
    internal class CategoryResponse
    {
        public CategoryResponse()
        {
            children_categories = new List<Category>();
            path_from_root = new List<Category>();
        }

        public string id { get; set; }
        public string name { get; set; }
        public List<Category> children_categories { get; set; }
        public List<Category> path_from_root { get; set; }
    }
}
