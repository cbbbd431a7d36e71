/*
 * Holds one product image for e-commerce sync: ids, URL, local path or Base64 content, file name
 * and MIME type, position, integration date, error message and a delete flag.
 */
using System;

namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class ProdutoImagem
    {
        public int Cod { get; set; }
        public int CodProdutosEcommerce { get; set; }
        public int CodProdutosImagens { get; set; }
        public string URLImagem { get; set; }
        public DateTime DataIntegracao { get; set; }
        public string NomeDoArquivo { get; set; }
        public string Mime { get; set; }
        public string CaminhoImagem { get; set; }
        public string Base64 { get; set; }
        public long Posicao { get; set; }
        public string MensagemErro { get; set; }
        public bool Excluir { get; set; }
        public int CodigoEcommerceIntegracao { get; set; }

        public override int GetHashCode()
        {
            // Same scheme as Produto: identity hash XOR Cod, so the hash changes if Cod changes
            // while the image sits in a hashed collection.
            return base.GetHashCode() ^ Cod;
        }
    }
}
