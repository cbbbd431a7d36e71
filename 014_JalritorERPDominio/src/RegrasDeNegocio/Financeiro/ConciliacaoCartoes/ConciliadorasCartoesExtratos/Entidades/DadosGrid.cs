/*
 * Row shape for the card-statement grid. It holds raw codes, card data, dates and amounts, and
 * adds read-only string properties that pass those values to FormatHelper for display. Consumers
 * bind to the string forms, and the numeric forms stay available for sums such as TotaisGrid.
 */
using Evvavex.Util;
using Jalritor.Util;
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.ConciliacaoCartoes.ConciliadorasCartoesExtratos.Entidades
{
    public class DadosGrid
    {
        public int Cod { get; set; }
        public int CodFinanceiroTitulos { get; set; }
        /// <summary>
        /// This is a list rather than a single code, so one row can refer to several companies.
        /// </summary>
        public List<int> CodEmpresas { get; set; }
        public string Numero { get; set; }
        public string Bandeira { get; set; }
        public string TipoCartao { get; set; }
        public string IDTransacaoCartao { get; set; }
        public string NSUCartao { get; set; }
        public byte ParcelaCartao { get; set; }
        public byte TotalParcelasCartao { get; set; }
        /// <summary>
        /// Combines installment and total, so ParcelaCartao 2 and TotalParcelasCartao 6 give "2/6";
        /// being bytes, each is limited to 0–255.
        /// </summary>
        public string Parcela => $"{ParcelaCartao}/{TotalParcelasCartao}";
        public DateTime? DataEmissao { get; set; }
        /// <summary>
        /// DataEmissao is nullable and is passed to FormatHelper.Data as is, while DataProgramacao
        /// below is always set.
        /// </summary>
        public string DataEmissaoString => FormatHelper.Data(DataEmissao);
        public DateTime DataProgramacao { get; set; }
        public string DataProgramacaoString => FormatHelper.Data(DataProgramacao);
        public decimal ValorParcela { get; set; }
        public string ValorParcelaString => FormatHelper.Valor(ValorParcela);
        public decimal ValorTaxaCartao { get; set; }
        public string ValorTaxaCartaoString => FormatHelper.Valor(ValorTaxaCartao);
        public decimal ValorTaxaAntecipacao { get; set; }
        public string ValorTaxaAntecipacaoString => FormatHelper.Valor(ValorTaxaAntecipacao);
        /// <summary>
        /// Unlike ValorLiquido, this amount has no formatted string counterpart.
        /// </summary>
        public decimal ValorLiquidoExtrato { get; set; }
        public decimal ValorLiquido { get; set; }
        public string ValorLiquidoString => FormatHelper.Valor(ValorLiquido);
        public decimal Saldo { get; set; }
        public string SaldoString => FormatHelper.Valor(Saldo);
        public bool PossuiTituloFinanceiro { get; set; }
    }
}
