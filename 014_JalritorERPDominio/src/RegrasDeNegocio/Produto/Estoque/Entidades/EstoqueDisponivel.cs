/*
 * Holds the stock figures for one product, company and lot/grid combination. It has fifteen
 * numbered stock levels and counters for service orders, pre-sales, purchase and sale orders,
 * future deliveries and the production stages. Each decimal is paired with a string field of the
 * same name prefixed by Operador. It ends with a Saldo and the codes of the related documents. The
 * class does no arithmetic, so whatever fills it must also compute Saldo.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Entidades
{
    public class EstoqueDisponivel
    {
        /// <summary>
        /// The empty constructor leaves every decimal and int at 0 and every string, including the
        /// Operador fields, at null. Consumers must handle null operators.
        /// </summary>
        public EstoqueDisponivel() { }

        public int CodProdutos { get; set; }
        public int CodEmpresas { get; set; }
        /// <summary>
        /// LoteGrade is a single string, so lot and grid share one key alongside CodProdutos and
        /// CodEmpresas.
        /// </summary>
        public string LoteGrade { get; set; }
        /// <summary>
        /// EstoqueAtual1 to EstoqueAtual15 are fixed numbered slots. Adding a level means adding a
        /// value and operator pair here and in whatever populates them.
        /// </summary>
        public decimal EstoqueAtual1 { get; set; }
        public string OperadorEstoqueAtual1 { get; set; }
        public decimal EstoqueAtual2 { get; set; }
        public string OperadorEstoqueAtual2 { get; set; }
        public decimal EstoqueAtual3 { get; set; }
        public string OperadorEstoqueAtual3 { get; set; }
        public decimal EstoqueAtual4 { get; set; }
        public string OperadorEstoqueAtual4 { get; set; }
        public decimal EstoqueAtual5 { get; set; }
        public string OperadorEstoqueAtual5 { get; set; }
        public decimal EstoqueAtual6 { get; set; }
        public string OperadorEstoqueAtual6 { get; set; }
        public decimal EstoqueAtual7 { get; set; }
        public string OperadorEstoqueAtual7 { get; set; }
        public decimal EstoqueAtual8 { get; set; }
        public string OperadorEstoqueAtual8 { get; set; }
        public decimal EstoqueAtual9 { get; set; }
        public string OperadorEstoqueAtual9 { get; set; }
        public decimal EstoqueAtual10 { get; set; }
        public string OperadorEstoqueAtual10 { get; set; }
        public decimal EstoqueAtual11 { get; set; }
        public string OperadorEstoqueAtual11 { get; set; }
        public decimal EstoqueAtual12 { get; set; }
        public string OperadorEstoqueAtual12 { get; set; }
        public decimal EstoqueAtual13 { get; set; }
        public string OperadorEstoqueAtual13 { get; set; }
        public decimal EstoqueAtual14 { get; set; }
        public string OperadorEstoqueAtual14 { get; set; }
        public decimal EstoqueAtual15 { get; set; }
        public string OperadorEstoqueAtual15 { get; set; }
        /// <summary>
        /// From here each document or production category has its own value and operator pair, in
        /// the same shape as the numbered levels.
        /// </summary>
        public decimal OrdensServicos { get; set; }
        public string OperadorOrdensServicos { get; set; }
        public decimal PreVenda { get; set; }
        public string OperadorPreVenda { get; set; }
        public decimal PedidosCompra { get; set; }
        public string OperadorPedidosCompra { get; set; }
        public decimal PedidosVenda { get; set; }
        public string OperadorPedidosVenda { get; set; }
        public decimal VendaEntregaFutura { get; set; }
        public string OperadorVendaEntregaFutura { get; set; }
        public decimal CompraEntregaFutura { get; set; }
        public string OperadorCompraEntregaFutura { get; set; }
        public decimal Producao { get; set; }
        public string OperadorProducao { get; set; }
        public decimal Producoes { get; set; }
        public string OperadorProducoes { get; set; }
        public decimal ProducoesComponentes { get; set; }
        public string OperadorProducoesComponentes { get; set; }
        public decimal ProducoesSementesEtapas { get; set; }
        public string OperadorProducoesSementesEtapas { get; set; }
        /// <summary>
        /// Saldo has no operator pair and is never derived inside this class.
        /// </summary>
        public decimal Saldo { get; set; }
        /// <summary>
        /// These codes are ints that default to 0 when no related document is set.
        /// </summary>
        public int CodOrdensServicosNew { get; set; }
        public int CodPreVenda { get; set; }
        public int CodPedidosItensVenda { get; set; }
        public int CodPedidosItensCompra { get; set; }
    }
}
