/*
 * Describes one grid variant of a product for e-commerce sync. It holds row and column values,
 * stock, prices, barcode, weight and size. It also holds marketplace-specific row and column
 * descriptions, the parent product's integration code, and delete flag and error message fields.
 */
namespace Jalritor.Integracoes.ECommerces.Entidades
{
    public class ProdutoVariante
    {
        /// <summary>
        /// A string here, unlike the int Cod of Produto and ProdutoImagem.
        /// </summary>
        public string Cod { get; set; }

        public int CodProdutosGradeTipo { get; set; }

        public int CodProdutos { get; set; }
        public string NomeProduto { get; set; }
        public string DescricaoGrade { get; set; }
        public string DescricaoLinhaGrade { get; set; }
        public string DescricaoColunaGrade { get; set; }
        public string DescricaoLinhaMercadoLivreGrade { get; set; }
        public string DescricaoColunaMercadoLivreGrade { get; set; }
        public string DescricaoLinhaMagentoGrade { get; set; }
        public string DescricaoColunaMagentoGrade { get; set; }

        public string Linha { get; set; }
        public string Coluna { get; set; }

        public bool Ativo { get; set; }
        public decimal QuantidadeEstoque { get; set; }

        public decimal Preco { get; set; }

        public decimal PrecoPromocao { get; set; }
        public string CodigoBarra { get; set; }

        public decimal Peso { get; set; }
        /// <summary>
        /// Width, height and length are ints here, so they cannot hold fractional sizes, unlike
        /// Produto's decimal dimensions.
        /// </summary>
        public int Largura { get; set; }
        public int Altura { get; set; }
        public int Comprimento { get; set; }

        public string ChaveConversaoEntidades { get; set; }

        public bool GradeAtualizacao { get; set; }

        public string CodigoIntegracaoProdutoPai { get; set; }

        public bool Excluir { get; set; }
        public string MensagemErro { get; set; }
        public string CodigoVarianteIntegracao { get; set; }
        public int CodProdutosEcommerceVariantes { get; set; }
        public int CodigoVariacaoIntegracao { get; set; }
    }
}
