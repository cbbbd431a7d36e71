/*
 * View model for one component of an order item: the product code and name, the available stock,
 * the ControlarGrade byte, the quantity and the lot.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.PedidosItens.PedidosItensComponentes.Entidades
{
    public class MV_PedidosItensComponentes
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public string Produto { get; set; }
        public decimal EstoqueDisponivel { get; set; }
        public byte ControlarGrade { get; set; }
        public decimal Quantidade { get; set; }
        public string Lote { get; set; }
    }
}
