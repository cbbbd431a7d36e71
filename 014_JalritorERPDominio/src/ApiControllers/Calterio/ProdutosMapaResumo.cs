/*
 * Holds one product line of a summary for serialization; the quantity and value totals are
 * non-nullable decimals, so an unset total is written as zero rather than null.
 */
namespace Jalritor.ERP.Dominio.ApiControllers.Calterio
{
    class ProdutosMapaResumo
    {
        public int CodProduto { get; set; }
        public string Gtin { get; set; }
        public string Descricao { get; set; }
        public string Unidade { get; set; }
        public string Cest { get; set; }
        public string Ncm { get; set; }
        public decimal Quantidade { get; set; }
        public decimal ValorDesconto { get; set; }
        public decimal ValorAcrescimo { get; set; }
        public decimal ValorCancelado { get; set; }
        public decimal ValorTotal { get; set; }


    }
}
