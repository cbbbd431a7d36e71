// Members of TAB_PreVendaFormasPagamento that the e-commerce order integration reads and writes
// (IntegrarPedido.DocumentoTemPagamentos, GravarPreVendaECommerce.GravarFormasPagamento): the
// pre-sale a payment belongs to and the payment's fields as MV_FormaPagamento carries them; the
// map leaves them to EF's conventions.
using System;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_PreVendaFormasPagamento
    {
        public int? CodPreVenda { get; set; }
        public TipoPreVendaFormasPagamento? Tipo { get; set; }
        public int? CodBancos { get; set; }
        public int? CodBandeirasCartao { get; set; }
        public int? CodMeiosPagamentos { get; set; }
        public string NSU { get; set; }
        public DateTime? Data { get; set; }
        public byte? ParcelaCartao { get; set; }
        public byte? TotalParcelaCartao { get; set; }
        public byte? TipoCartao { get; set; }
    }
}
