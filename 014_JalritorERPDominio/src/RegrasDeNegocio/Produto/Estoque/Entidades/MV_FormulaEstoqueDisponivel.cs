/*
 * Holds one operator string for each source that can enter the available-stock formula. The
 * sources are fifteen numbered stock types, service orders, pre-sales, sales and purchase orders,
 * future-delivery sales and purchases, and four production-related sources. ProducoesOperador and
 * ProducoesSementesEtapasOperador match by name the fragments built by QueryProducoesSQL and
 * QueryProducoesSementesEtapasSQL. Every field is a string with no default, so an unset source
 * reads as null.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public class MV_FormulaEstoqueDisponivel
    {
        public string Estoque1Operador { get; set; }
        public string Estoque2Operador { get; set; }
        public string Estoque3Operador { get; set; }
        public string Estoque4Operador { get; set; }
        public string Estoque5Operador { get; set; }
        public string Estoque6Operador { get; set; }
        public string Estoque7Operador { get; set; }
        public string Estoque8Operador { get; set; }
        public string Estoque9Operador { get; set; }
        public string Estoque10Operador { get; set; }
        public string Estoque11Operador { get; set; }
        public string Estoque12Operador { get; set; }
        public string Estoque13Operador { get; set; }
        public string Estoque14Operador { get; set; }
        public string Estoque15Operador { get; set; }
        public string OrdensServicosOperador { get; set; }
        public string PreVendaOperador { get; set; }
        public string PedidosVendaOperador { get; set; }
        public string PedidosCompraOperador { get; set; }
        public string VendaEntregaFuturaOperador { get; set; }
        public string CompraEntregaFuturaOperador { get; set; }
        public string ProducaoOperador { get; set; }
        public string ProducoesOperador { get; set; }
        public string ProducoesComponentesOperador { get; set; }
        public string ProducoesSementesEtapasOperador { get; set; }
    }
}
