using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.AnaliseFinanceiraCliente.Entidades
{
    /// <summary>
    /// Classe de objetos de analise financeira de clientes; 
    /// O objetivo de cada propriedade da classe está descrita abaixo;
    /// </summary>
    public class MV_AnaliseFinanceiraCliente
    {
        /// <summary>
        /// Código do cliente.
        /// </summary>
        public int Cod { get; set; }
        /// <summary>
        /// Descrição do cliente.
        /// </summary>
        public string Cliente { get; set; }
        /// <summary>
        /// Total de vendas do cliente.
        /// </summary>
        public decimal TotalVendas { get; set; }
        /// <summary>
        /// Data da última venda. 
        /// </summary>
        public DateTime DataUltimaVenda { get; set; }
        /// <summary>
        /// Saldo das contas a receber do cliente.
        /// </summary>
        public decimal SaldoContasReceber { get; set; }
        /// <summary>
        /// Saldo das contas a receber vencidas do cliente.
        /// </summary>
        public decimal SaldoContasReceberVencidas { get; set; }
        /// <summary>
        /// Saldo do limite de crédito do cliente.
        /// </summary>
        public decimal SaldoLimiteCredito { get; set; }
        /// <summary>
        /// Percentual de pontualidade do cliente.
        /// </summary>
        public int PercentualPontualidade { get; set; }
        /// <summary>
        /// Percentual de inadimplência do cliente.
        /// </summary>
        public int PercentualInadimplencia { get; set; }
        /// <summary>
        /// Prazo médio de recebimento.
        /// </summary>
        public decimal PrazoMedioRecebimento { get; set; }
        /// <summary>
        /// Prazo médio de compra.
        /// </summary>
        public decimal PrazoMedioVendas { get; set; }
        /// <summary>
        /// Número de telefone do cliente.
        /// </summary>
        public string TelefoneCliente { get; set; }
        /// <summary>
        /// Observação para o cliente.
        /// </summary>
        public string ObservacaoCliente { get; set; }
        /// <summary>
        /// Indica se o cliente está bloqueado.
        /// </summary>
        public byte Bloqueado { get; set; }
        /// <summary>
        /// Data de bloqueio do cliente, se esse estiver bloqueado.
        /// </summary>
        public DateTime? DataBloqueio { get; set; }
        /// <summary>
        /// Tipo de pessoa do cliente (física ou jurídica).
        /// </summary>
        public byte TipoPessoa { get; set; }

    }
}
