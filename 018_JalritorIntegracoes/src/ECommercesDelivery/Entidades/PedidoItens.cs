/*
 * Order line item with its item id and product codes, a decimal quantity, unit price and discount,
 * totals for the line, the discount and the add-ons, a note, the chosen optionals and a full URL.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class PedidoItens
    {
        public PedidoItens()
        {
            // Starting Opcionais empty means an item with no add-ons can be iterated without a
            // null check.
            Opcionais = new List<PedidoItensOpcional>();
        }
        public string IdItem { get; set; }
        public int CodPedido { get; set; }
        /// <summary>
        /// Stored as a string here, while the optionals in Opcionais carry CodProduto as an int.
        /// </summary>
        public string CodProduto { get; set; }
        public string CodProdutoIntegracao { get; set; }
        public string Descricao { get; set; }
        public decimal QuantidadeLiquida { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal DescontoUnitario { get; set; }
        public decimal ValorTotalDesconto { get; set; }
        public decimal ValorTotalItem { get; set; }
        public decimal ValorTotalAdicionais { get; set; }
        public string Observacao { get; set; }
        public List<PedidoItensOpcional> Opcionais { get; set; }
        public string UrlCompleta { get; set; }
    }
}
