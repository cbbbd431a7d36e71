/*
 * Carries one price quote for a purchase-order item and a client, as read by GravarPrecos. Every
 * value except Cod may be null, and Cod 0 means no key is known yet.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Precos.Entidades
{
    public class MV_Precos
    {        
        public int Cod { get; set; }
        public int? CodOrdemCompraItens { get; set; }
        public int? CodClientes { get; set; }
        public decimal? Preco { get; set; }
        public decimal? IPI { get; set; }
        public decimal? ICMS { get; set; }
        public decimal? ST { get; set; }
        public decimal? Desconto { get; set; }
        public decimal? DescontoUnitario { get; set; }
        public decimal? DiferencialAliquota { get; set; }
        public string Observacao { get; set; }
        public int? CodPedidosItens { get; set; }
        public string NCM { get; set; }
    }
}
