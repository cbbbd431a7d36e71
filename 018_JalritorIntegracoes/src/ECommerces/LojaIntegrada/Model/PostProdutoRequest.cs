/*
 * Body for creating a product. It holds identifiers, descriptive text, flags, weight and integer
 * dimensions, a parent reference, a brand and string lists for variations, grades and categories.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class PostProdutoRequest
    {
        /// <summary>
        /// Nullable, so a product can be sent without an external id.
        /// </summary>
        public int? id_externo { get; set; }
        public string sku { get; set; }
        public string mpn { get; set; }
        public string ncm { get; set; }
        public string nome { get; set; }
        public string descricao_completa { get; set; }
        public bool ativo { get; set; }
        public bool destaque { get; set; }
        public decimal peso { get; set; }
        public int altura { get; set; }
        public int largura { get; set; }
        public int profundidade { get; set; }
        public string pai { get; set; }
        public string tipo { get; set; }
        public List<string> variacoes { get; set; }
        public bool usado { get; set; }
        public List<string> grades { get; set; }
        public List<string> categorias { get; set; }
        public string marca { get; set; }
        public bool removido { get; set; }
    }
}
