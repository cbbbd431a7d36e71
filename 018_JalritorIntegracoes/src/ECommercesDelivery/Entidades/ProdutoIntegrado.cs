/*
 * Product as read back from a platform: integration code, name, description, EAN, unit, price,
 * discount and discounted price, group, active flag, optional size, system code, full URL, flavour
 * count and its optionals.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class ProdutoIntegrado
    {
        public ProdutoIntegrado()
        {
            // Creating the list here keeps ProdutosOpcionais non-null even for products that have
            // no optionals.
            ProdutosOpcionais = new List<ProdutoOpcionalIntegrado>();
        }
        public string CodigoProdutoIntegracao { get; set; }
        public string Nome { get; set; }
        public string Descricao { get; set; }
        public string CodigoEan { get; set; }
        public int CodUnidadeMedida { get; set; }
        public decimal PrecoUnitario { get; set; }
        public decimal Desconto { get; set; }
        public int CodProdutoGrupo { get; set; }
        public bool Ativo { get; set; }
        /// <summary>
        /// Nullable, so a product without a size leaves this null.
        /// </summary>
        public int? CodTamanho { get; set; }
        public string CodProduto { get; set; }
        public decimal PrecoDesconto { get; set; }
        public string URLCompleta { get; set; }
        public int QuantidadeSabores { get; set; }
        public List<ProdutoOpcionalIntegrado> ProdutosOpcionais { get; set; }
    }
}
