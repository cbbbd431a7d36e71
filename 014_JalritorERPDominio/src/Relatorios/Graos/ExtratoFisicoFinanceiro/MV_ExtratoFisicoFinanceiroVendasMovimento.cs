using System;

namespace Jalritor.ERP.Dominio.Relatorios.Graos.ExtratoFisicoFinanceiro
{
    /// <summary>
    /// One printed line of a customer's statement, with the balances as they stand after it.
    /// </summary>
    [Serializable]
    public class MV_ExtratoFisicoFinanceiroVendasMovimento
    {
        public int? CodClientes { get; set; }
        public string Clientes { get; set; }
        public string CNPJ { get; set; }
        public DateTime? Data { get; set; }
        public string NumeroDocumento { get; set; }
        public int CodNaturezaOperacao { get; set; }
        public string HistoricoOperacao { get; set; }
        public DateTime? DataVencimento { get; set; }
        public decimal Quantidade { get; set; }
        public decimal ValorUnitario { get; set; }
        public decimal ValorTotal { get; set; }
        public decimal SaldoEntregar { get; set; }
        public decimal SaldoFixar { get; set; }
        public decimal SaldoFinanceiro { get; set; }
    }

    /// <summary>
    /// The customers' financial balances summed, at the start and at the end of the period.
    /// </summary>
    [Serializable]
    public class MV_ExtratoFisicoFinanceiroMovimentoTotalizadores
    {
        public decimal SaldoFinanceiroInicialGeral { get; set; }
        public decimal SaldoFinanceiroFinalGeral { get; set; }
    }
}
