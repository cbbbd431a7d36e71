/*
 * Optional chosen on an order item, with integer ids, a numeric type code, a description, a unit
 * price and a note; its quantities are whole numbers, unlike the decimal quantity of the parent
 * item.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class PedidoItensOpcional
    {
        #region Atributos
        public int IdItem { get; set; }
        public int CodProduto { get; set; }
        public string CodProdutoOpcionalIntegracao { get; set; }
        public int TipoOpcional { get; set; }
        public string Descricao { get; set; }
        public decimal ValorUnitario { get; set; }
        public string Observacao { get; set; }
        public int QuantidadeLiquida { get; set; }
        public int QuantidadeMaxima { get; set; }
        #endregion
    }
}
