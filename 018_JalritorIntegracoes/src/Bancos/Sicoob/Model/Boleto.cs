/*
 * Request body for boleto registration, whose property names are the JSON field names that Gerar
 * serializes. Dates are yyyy-MM-dd strings and amounts are doubles. Gerar never sets
 * identificacaoBoletoEmpresa, dataLimitePagamento, the second and third discounts or gerarPdf, so
 * they keep their defaults of null, 0 or false. A 0 in codigoProtesto or codigoNegativacao means
 * the input code was outside the values Gerar handles.
 */
namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
    class Boleto
    {
        public int numeroCliente { get; set; }
        public int codigoModalidade { get; set; }
        public int numeroContaCorrente { get; set; }
        public string codigoEspecieDocumento { get; set; }
        public string dataEmissao { get; set; }
        public string seuNumero { get; set; }
        public string identificacaoBoletoEmpresa { get; set; }
        /// <summary>
        /// Filled from boleto.Emitente; identificacaoDistribuicaoBoleto gets the same value.
        /// </summary>
        public int identificacaoEmissaoBoleto { get; set; }
        public int identificacaoDistribuicaoBoleto { get; set; }
        public double valor { get; set; }
        public string dataVencimento { get; set; }
        public string dataLimitePagamento { get; set; }
        public double valorAbatimento { get; set; }
        public int tipoDesconto { get; set; }
        public string dataPrimeiroDesconto { get; set; }
        /// <summary>
        /// Holds either a fixed amount or a percentage, depending on tipoDesconto.
        /// </summary>
        public double valorPrimeiroDesconto { get; set; }
        public string dataSegundoDesconto { get; set; }
        public double valorSegundoDesconto { get; set; }
        public string dataTerceiroDesconto { get; set; }
        public double valorTerceiroDesconto { get; set; }
        public int tipoMulta { get; set; }
        public string dataMulta { get; set; }
        public double valorMulta { get; set; }
        public int tipoJurosMora { get; set; }
        public string dataJurosMora { get; set; }
        public double valorJurosMora { get; set; }
        public int numeroParcela { get; set; }
        public bool aceite { get; set; }
        public int codigoNegativacao { get; set; }
        public int numeroDiasNegativacao { get; set; }
        public int codigoProtesto { get; set; }
        public int numeroDiasProtesto { get; set; }
        public Pagador pagador { get; set; }
        public BeneficiarioFinal beneficiarioFinal { get; set; }
        public bool gerarPdf { get; set; }
        public int codigoCadastrarPIX { get; set; }
    }
}
