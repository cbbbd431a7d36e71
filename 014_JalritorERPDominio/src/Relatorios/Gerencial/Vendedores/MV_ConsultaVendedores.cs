namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendedores
{
    /// <summary>
    /// One salesperson's line of the panel (code 0: what has no salesperson): sales and returns of
    /// the period and their cost, the margin, average term, invoices and clients served against
    /// the client portfolio, receivables open and overdue, expenses and the result.
    /// </summary>
    public class MV_ConsultaVendedores
    {
        public int CodVendedores { get; set; }
        public string Vendedor { get; set; }
        public int CodGerente { get; set; }
        public string Gerente { get; set; }
        public decimal ValorVendas { get; set; }
        public decimal ValorDevolucoes { get; set; }
        public decimal ValorVendasLiquidas => ValorVendas - ValorDevolucoes;
        public decimal Custo { get; set; }
        public decimal MargemContribuicao => ValorVendasLiquidas - Custo;
        /// <summary>
        /// Margin over net sales, in percent; 0 without net sales.
        /// </summary>
        public decimal PercentualMargem => ValorVendasLiquidas == 0 ? 0 : decimal.Round(MargemContribuicao / ValorVendasLiquidas * 100, 2);
        public decimal PrazoMedio { get; set; }
        public int QuantidadeNotas { get; set; }
        public decimal TicketMedio => QuantidadeNotas == 0 ? 0 : decimal.Round(ValorVendasLiquidas / QuantidadeNotas, 2);
        public int ClientesAtendidos { get; set; }
        public int ClientesCarteira { get; set; }
        /// <summary>
        /// Clients served over the portfolio, in percent; 0 without a portfolio.
        /// </summary>
        public decimal PercentualPositivacao => ClientesCarteira == 0 ? 0 : decimal.Round((decimal)ClientesAtendidos / ClientesCarteira * 100, 2);
        public decimal TitulosAberto { get; set; }
        public decimal TitulosVencidos { get; set; }
        public decimal PercentualInadimplencia => TitulosAberto == 0 ? 0 : decimal.Round(TitulosVencidos / TitulosAberto * 100, 2);
        public decimal DespesasBancosCaixa { get; set; }
        public decimal DespesasTitulos { get; set; }
        public decimal Despesas => DespesasBancosCaixa + DespesasTitulos;
        public decimal Resultado => MargemContribuicao - Despesas;
    }
}
