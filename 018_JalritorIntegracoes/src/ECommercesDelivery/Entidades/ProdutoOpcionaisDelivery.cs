/*
 * Optional item linked to a product. It holds product and item codes, a name, a TipoOpcional kind,
 * flavor and border limits, a price and an error message. It is the element type of both lists on
 * ProdutoDelivery.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoOpcionaisDelivery
    {
        public int? CodProdutoECommerce { get; set; }

        public string ChaveAPIAnotaMeuPedido { get; set; }

        public int CodProduto { get; set; }

        public int CodProdutoOpcional { get; set; }

        public int CodItemOpcional { get; set; }

        public string Nome { get; set; }

        public TipoOpcional TipoOpcional { get; set; }

        public int? QuantidadeMaximaSabores { get; set; }

        public int? QuantidadeMaximaBordas { get; set; }

        public decimal ValorUnitario { get; set; }

        public string Descricao { get; set; }

        public string MensagemErro { get; set; }

        /// <summary>
        /// These two codes are strings, unlike the int codes elsewhere in this record.
        /// </summary>
        public string CodProdutoGrupoAdicionais { get; set; }

        public string CodProdutoOpcionalIntegracao { get; set; }
    }
}
