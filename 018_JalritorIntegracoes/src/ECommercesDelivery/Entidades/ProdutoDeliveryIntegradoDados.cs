/*
 * Record for one product with codes, name, EAN, prices, group, status, image URL and flavor count.
 * QuantidadeSabores is a plain int and defaults to zero.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoDeliveryIntegradoDados
    {
        public int CodigoProdutoIntegracao { get; set; }

        public string Nome { get; set; }

        public string Descricao { get; set; }

        public string CodigoEan { get; set; }

        public int CodUnidadeMedida { get; set; }

        public decimal PrecoUnitario { get; set; }

        public decimal Desconto { get; set; }

        public int CodProdutoGrupo { get; set; }

        public bool Ativo { get; set; }

        /// <summary>
        /// The only nullable field in this record, so an unset size code is null rather than zero.
        /// </summary>
        public int? CodTamanho { get; set; }

        public int CodProduto { get; set; }

        public decimal PrecoDesconto { get; set; }

        public string URLCompleta { get; set; }

        public int QuantidadeSabores { get; set; }
    }
}
