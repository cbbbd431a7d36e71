/*
 * Optional item attached to a Produto; the same type fills both Produto.Complementos and
 * Produto.Pizzas.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoOpcionais
    {
        public ProdutoOpcionais()
        {
            // Creating the image here keeps Imagem non-null on every new instance.
            Imagem = new ProdutoImagem();
        }
        public int? CodProdutoECommerce { get; set; }
        public int CodProduto { get; set; }
        public int CodProdutoOpcional { get; set; }
        public int CodItemOpcional { get; set; }
        public string Nome { get; set; }
        public TipoOpcional TipoOpcional { get; set; }
        /// <summary>
        /// Nullable here, while Produto keeps its flavour and crust limits as plain ints.
        /// </summary>
        public int? QuantidadeMaximaSabores { get; set; }
        public int? QuantidadeMaximaBordas { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal EstoqueDisponivel { get; set; }
        public string Descricao { get; set; }
        public string DescricaoGrupo { get; set; }
        public string MensagemErro { get; set; }
        public string CodProdutoGrupoAdicionais { get; set; }
        public string CodigoProdutoOpcionalIntegracao { get; set; }
        /// <summary>
        /// Conversion key carried alongside the integration codes; this file does nothing else with
        /// it.
        /// </summary>
        public string ChaveConversaoEntidades { get; set; }
        public ProdutoImagem Imagem { get; set; }
    }
}
