/*
 * Carries the editable fields of a client's part in a purchase order into GravarClientes, which
 * copies each one onto the stored row. A Cod of zero or less creates a new row.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Compras.OrdemCompra.Clientes.Entidades
{
    public class MV_Clientes
    {
        public int Cod { get; set; }
        public int? CodOrdemCompra { get; set; }
        public int? CodClientes { get; set; }
        public string Emails { get; set; }              
        public decimal? Frete { get; set; }
        public string TipoFrete { get; set; }              
        public string Observacoes { get; set; }              
        public string CondicoesPagamento { get; set; }              
        public DateTime? DataEntrega { get; set; }              
        public decimal? ValorDesconto { get; set; }
    }
}
