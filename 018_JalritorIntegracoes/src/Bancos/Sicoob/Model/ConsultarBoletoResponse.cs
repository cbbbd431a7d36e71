/*
 * One movement record from a downloaded file. Its dates are strings that ConversorHelper.Date
 * converts. When dataPrevisaoCredito is null, Consultar falls back to dataLiquidacao. numeroTitulo
 * is widened to long for the detail lookup.
 */
namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
    class ConsultarBoletoResponse
    {
        public int numeroTitulo { get; set; }
        public decimal valorTituloAtualizado { get; set; }
        public string siglaMovimento { get; set; }
        public decimal valorAbatimento { get; set; }
        public string dataLiquidacao { get; set; }
        public string dataVencimentoTitulo { get; set; }
        public string dataPrevisaoCredito { get; set; }
        public decimal valorTarifaMovimento { get; set; }
        public decimal valorMultaAtual { get; set; }
        public decimal valorDesconto { get; set; }
        public decimal valorMoraAtual { get; set; }
        public decimal valorTitulo { get; set; }
        public decimal valorLiquido { get; set; }
    }
}
