/*
 * Holds one payment entry of an order, which GravarPedidosFormasPagamento copies field by field
 * into TAB_PedidosFormasPagamento; only the order code is required, and every other value may be
 * null.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Pedido.Pagamento.Entidades
{
    using System;

    public class MV_PedidosFormasPagamento
    {
        public int CodPedidos { get; set; }
        public byte? Tipo { get; set; }
        public int? CodBancos { get; set; }
        public int? CodBandeirasCartao { get; set; }
        public int? CodMeiosPagamentos { get; set; }
        public decimal? Valor { get; set; }
        public string NSU { get; set; }
        public DateTime? Data { get; set; }
        public byte? ParcelaCartao { get; set; }
        public byte? TotalParcelaCartao { get; set; }
        public byte? TipoCartao { get; set; }
    }
}
