/*
 * Carries one requisition product line, as Gravar's query builds it, before it becomes a purchase
 * order item row; Cod is never filled there.
 */
#region Usings

#endregion

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Entidades
{
    public class MV_OrdemCompraItens
    {
        public int Cod { get; set; }
        public int CodProdutos { get; set; }
        public int? CodProdutosGradeTipo { get; set; }
        public decimal Quantidade { get; set; }
        public string Observacao { get; set; }
    }
}
