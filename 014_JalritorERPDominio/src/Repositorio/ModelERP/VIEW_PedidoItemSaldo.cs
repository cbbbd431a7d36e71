/*
 * Carries an order item's Quantidade, QuantidadeEntregue and Saldo for one product in CodPedidos.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class VIEW_PedidoItemSaldo
    {
        public int Cod { get; set; }
        public int CodPedidos { get; set; }
        public int CodProdutos { get; set; }
        public decimal Quantidade { get; set; }
        public decimal QuantidadeEntregue { get; set; }
        /// <summary>
        /// Read as given; nothing here computes it from the other two.
        /// </summary>
        public decimal Saldo { get; set; }
    }
}
