// Members of TAB_EcommerceFormasPagamento that the e-commerce order integration reads
// (IntegrarPedido.MontaFormasPagamentoDocumentoEcommerce): a store's payment, known by its id or
// its description, mapped to the ERP's payment type (TipoPreVendaFormasPagamento's values), the
// days between installments and the payment means; the map leaves them to EF's conventions.
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_EcommerceFormasPagamento
    {
        public int? IdFormaPagamentoEcommerce { get; set; }
        public string DescricaoFormaPagamentoEcommerce { get; set; }
        public byte FormaPagamento { get; set; }
        public int IntevaloDias { get; set; }
        public int? CodMeioPagamento { get; set; }
    }
}
