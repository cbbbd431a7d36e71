/*
 * Carries one payment entry for an order or pre-sale: its form type, bank, card brand, payment
 * means, amount, NSU, date, card installment and installment total, and card type. Every value
 * except NSU is nullable, so any part the source lacks stays null.
 */
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util;
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoEcommerces.Pedidos.Entidades
{
    public class MV_FormaPagamento
    {
        public TipoPreVendaFormasPagamento? TipoPreVendaFormasPagamento { get; set; }
        public byte? TipoPedidosFormasPagamento { get; set; }
        public int? CodBancos { get; set; }
        public int? CodBandeirasCartao { get; set; }
        public int? CodMeiosPagamentos { get; set; }
        public decimal? Valor { get; set; }
        public string NSU { get; set; }
        public DateTime? Data { get; set; }
        public byte? ParcelaCartao { get; set; }
        public byte? TotalParcelaCartao { get; set; }
        public TipoCartao? TipoCartao { get; set; }
    }
}
