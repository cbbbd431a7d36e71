using System;

namespace Jalritor.ERP.Dominio.Relatorios.Financeiro.ConciliacaoBancaria
{
    /// <summary>
    /// One row of the reconciliation (screen and report "MV_ConsultaConciliacaoBancaria"): a
    /// statement line beside the bank entry it is linked or suggested to, either side alone, or a
    /// day's balance (SaldoDia "S"). Values are the formatted amounts.
    /// </summary>
    public class MV_ConsultaConciliacaoBancaria
    {
        public int CodLancamentoExtrato { get; set; }
        public DateTime? DataLancamentoExtrato { get; set; }
        public string HistoricoLancamentoExtrato { get; set; }
        public string DocumentoLancamentoExtrato { get; set; }
        public string ValorLancamentoExtrato { get; set; }
        public int IntermediadorPagamentoIDTransacaoLancamentoExtrato { get; set; }
        public bool Ignorado { get; set; }

        public int CodLancamentoBanco { get; set; }
        public DateTime? DataLancamentoBanco { get; set; }
        public string HistoricoLancamentoBanco { get; set; }
        public string DocumentoLancamentoBanco { get; set; }
        public int CodPlanoContasLancamentoBanco { get; set; }
        public string PlanoContasLancamentoBanco { get; set; }
        public string ValorLancamentoBanco { get; set; }

        /// <summary>The statement line the bank entry is linked to (reconciled).</summary>
        public string CodExtrato { get; set; }
        /// <summary>The statement line the bank entry is suggested for.</summary>
        public string Recomendacao { get; set; }
        public string ConciliacaoAutomatica { get; set; }
        public string SaldoDia { get; set; }
        public SituacaoLancamento SituacaoLancamento { get; set; }
    }

    /// <summary>A line of the bank statement in the period.</summary>
    public class MV_LancamentosExtrato
    {
        public int Cod { get; set; }
        public DateTime Data { get; set; }
        public string Documento { get; set; }
        public string Historico { get; set; }
        public int IntermediadorPagamentoIDTransacao { get; set; }
        public decimal Valor { get; set; }
        public bool IgnorarLancamentosAutomaticos { get; set; }
    }

    /// <summary>
    /// A bank entry of the period, its value signed (out negative), the statement line it is linked
    /// to (0: none), the title it settles and how many collection records (boletos) that title has.
    /// Recomendado holds the statement line it was suggested for while the rows are built.
    /// </summary>
    public class MV_LancamentosBanco
    {
        public int Cod { get; set; }
        public DateTime Data { get; set; }
        public string Documento { get; set; }
        public string Historico { get; set; }
        public int CodPlanoContas { get; set; }
        public string PlanoContas { get; set; }
        public decimal Valor { get; set; }
        public int CodFinanceiroBancosCaixaExtratos { get; set; }
        public int Recomendado { get; set; }
        public int CodTitulo { get; set; }
        public int Cobranca { get; set; }
        public int IntermediadorPagamentoIDTransacao { get; set; }
    }

    /// <summary>A link between a bank entry and a statement line.</summary>
    public class MV_ConciliacaoBancaria
    {
        public int CodFinanceiroBancosCaixa { get; set; }
        public int CodFinanceiroBancosCaixaExtratos { get; set; }
    }
}
