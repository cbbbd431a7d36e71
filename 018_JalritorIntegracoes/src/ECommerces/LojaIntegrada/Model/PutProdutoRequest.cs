/*
 * Body for updating a product, with most of the fields of ProdutoResponse but with image
 * references as plain strings. Its DateTime fields are non-nullable, so an object that never sets
 * them carries DateTime.MinValue.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommerces.LojaIntegrada.Model
{
    internal class PutProdutoRequest
    {
        public int altura { get; set; }
        public string apelido { get; set; }
        public bool ativo { get; set; }
        public bool bloqueado { get; set; }
        public List<string> categorias { get; set; }
        public DateTime data_criacao { get; set; }
        public DateTime data_modificacao { get; set; }
        public bool destaque { get; set; }
        /// <summary>
        /// A string here, whereas ProdutoResponse holds a nested Imagem_Principal object.
        /// </summary>
        public string imagem_principal { get; set; }
        public List<string> imagens { get; set; }
        public int largura { get; set; }
        public string marca { get; set; }
        public string nome { get; set; }
        public string pai { get; set; }
        public decimal peso { get; set; }
        public int profundidade { get; set; }
        public string ncm { get; set; }
        public string gtin { get; set; }
        public string mpn { get; set; }
        public bool removido { get; set; }
        public string sku { get; set; }
        public string tipo { get; set; }
        public List<string> grades { get; set; }
        public List<string> variacoes { get; set; }
        public string url_video_youtube { get; set; }
        public bool usado { get; set; }
    }
}
