/*
 * Invoice line linking CodNota and CodPedido to a product, with quantity and unit price; no line
 * total is computed.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Mobile.Entidades
{
    class NotaItem
    {
        public int Cod { get; set; }
        public int CodNota { get; set; }
        public int CodPedido { get; set; }
        public int CodProduto { get; set; }
        public decimal Quantidade { get; set; }
        public decimal ValorUnitario { get; set; }
    }
}
