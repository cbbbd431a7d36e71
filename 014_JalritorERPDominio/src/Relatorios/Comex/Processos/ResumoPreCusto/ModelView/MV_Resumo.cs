/*
 * Holds the figures of one cost summary as settable properties for callers to fill and read, with
 * only one value computed here. Money amounts are decimals and percentages are strings, so any
 * formatting happens in the code that fills them. Expense lines are grouped into four lists of
 * MV_Despesas, each with a matching total property.
 */
using System;
using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.Relatorios.Comex.Processos.ResumoPreCusto.ModelView
{
    public class MV_Resumo
    {
        public decimal TotalProdutos { get; set; }

        public decimal TaxaDI { get; set; }

        /// <summary>
        /// Computed on every read and never stored, so changing TotalProdutos or TaxaDI changes it
        /// at once; for example 1000 × 5.2 gives 5200, and an unset TaxaDI of zero gives zero.
        /// </summary>
        public decimal TotalProdutosRS
        {
            get
            {
                return this.TotalProdutos * this.TaxaDI;
            }
        }

        public decimal Quantidade { get; set; }

        /// <summary>
        /// No list is initialized here, so each stays null until assigned and must be set before it
        /// is enumerated.
        /// </summary>
        public List<MV_Despesas> DespesasIncluidasValorUnitario { get; set; }

        public List<MV_Despesas> DespesasIncluidasDespesasAcessorias { get; set; }

        public List<MV_Despesas> OutrasDespesas { get; set; }

        public List<MV_Despesas> DespesasDiminuemCustoProduto { get; set; }

        public decimal TotalDespesasSomamCustoProduto { get; set; }

        public decimal TotalDespesasDiminuemCustoProduto { get; set; }

        public decimal TotalDespesasIncluidasValorUnitario { get; set; }

        public decimal TotalDespesasIncluidasDespesasAcessorias { get; set; }

        public decimal TotalOutrasDespesas { get; set; }

        public String TotalDespesasSomamCustoProdutoPercentual { get; set; }

        public String TotalDespesasDiminuemCustoProdutoPercentual { get; set; }

        public decimal ImpostosNaoRecuperaveis { get; set; }

        public String ImpostosNaoRecuperaveisPercentual { get; set; }

        public decimal ImpostosRecuperaveis { get; set; }

        public String ImpostosRecuperaveisPercentual { get; set; }

        public decimal TotalCustos { get; set; }

        public String TotalCustosPercentual { get; set; }

        public String Processo { get; set; }

        public String NumeroProcesso { get; set; }

        public String NumeroDI { get; set; }

        /// <summary>
        /// An unset date reads as DateTime.MinValue.
        /// </summary>
        public DateTime DataRegistroDI { get; set; }

        public DateTime DataPresencaCarga { get; set; }

        public decimal FreteMaritimo { get; set; }

        public decimal TaxaConversaoFinanceiro { get; set; }

        public decimal ValorTotalPagoFinanceiroRS { get; set; }

        public int QuantidadeContainer { get; set; }

        public decimal ReferenciaCustosFinanceiro { get; set; }

        public decimal ReferenciaDespesasFinanceiro { get; set; }

        public decimal FOBMedioPorContainer { get; set; }

        public decimal MediaTaxaPagamento { get; set; }

        public String SimboloMoeda { get; set; }

    }

    /// <summary>
    /// One expense line: a text label, an amount and a percentage kept as preformatted text.
    /// </summary>
    public class MV_Despesas
    {
        public String Descricao { get; set; }

        public decimal Valor { get; set; }

        public String Percentual { get; set; }
    }
}
