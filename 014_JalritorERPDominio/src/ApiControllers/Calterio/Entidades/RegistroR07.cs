namespace Jalritor.ERP.Dominio.ApiControllers.Calterio.Entidades
{
    /// <summary>
    /// Record R07 is one payment of a receipt. IndicadorEstorno always returns false and
    /// ValorEstornado always returns 0, so reversals cannot be expressed through this record.
    /// ValorPago is nullable and may be sent as null.
    /// </summary>
    public class RegistroR07
    {
        /// <summary>
        /// Número de Fabricação do ECF (* Este número representa o número do equipamento de emissão do ECF ou terminal de Emissão FNF)
        /// </summary>
        public string NumeroFabricacaoECF { get; set; }
        /// <summary>
        /// Flag que Indica se o Registro Diz Respeito a Memória Fiscal
        /// </summary>
        public bool MFAdicional { get; set; }
        /// <summary>
        /// Modelo do ECF
        /// </summary>
        public string ModeloECF { get; set; }
        /// <summary>
        /// Número do Usuário PAF-ECF
        /// Fixo no 1
        /// </summary>
        public int NumeroUsuario { get; set; }
        /// <summary>
        /// Contador Geral de Ordem de Operação - O campo deve ser preenchido com o valor "null"
        /// </summary>
        public int? ContadorOrdemOperacao { get; set; }
        /// <summary>
        /// Contador Sequencial do Cupom Fiscal Incrementado a Cada Cupom Impresso (Não pode pular números)
        /// </summary>
        public int? ContadorCupomFiscal { get; set; }
        /// <summary>
        /// Contador Geral de Operação não Fiscal - O campo deve ser preenchido com o valor "null"
        /// </summary>
        public int? ContadorGeralOperacaoNaoFiscal { get; set; }
        /// <summary>
        /// Preencher com o código da Tributação do pagamento (F1, I1, N1 ou Código da Totalização da Forma de Pagamento)
        /// O tratamento de integração deve respeitar a região sendo necessário a configuração no PDV correspondente para região que o processo representa, 
        /// caso o contrario o tratamento passara a incorretamente tributar este pagamento como ISSQN (S0), sendo agrupado diretamente no cálculo do imposto do ECF
        /// Caso o o tratamento seja feito incorretamente, o comportamento padrão ao cancelar o pagamento sera somar o valor no Totalizador Parcial setado, para regularizar, é necessário validar a configuração dos totos da impressora
        /// * F1 – Substituição Tributária
        /// * I1 – Isenção de ICMS
        /// * N1 – Não Tributado
        /// Ou Código da Totalização da Forma de Pagamento nos casos abaixo (W_FormasPgto.CodTotalizador):
        /// * $ - Em dinheiro
        /// </summary>
        public int FormaPagamento { get; set; }
        /// <summary>
        /// Valor Pago na Forma de Pagamento ou Recebimento do Leitor de Cheques (Valor Recebido pelo Fornecedor somado, 
        /// caso seja cheque exigir o recebimento dos dados do cheque via integração para imprimi-los, 
        /// retirando o valor do troco sempre do pagamento no dinheiro, 
        /// caso a opção selecionada não seja em dinheiro, deverá ser tratado para que não aceite este procedimento)
        /// </summary>
        public decimal? ValorPago { get; set; }
        /// <summary>
        /// Indicador de Estorno, o Campo deve ser informado com valor "N"
        /// </summary>
        public bool IndicadorEstorno { get { return false; } }
        /// <summary>
        /// Valor Estornado na forma de Pagamento (Não em Vendas)
        /// </summary>
        public decimal ValorEstornado { get { return 0M; } }
    }
}
