/*
 * Represents one sale line as the caller enters it, and derives three totals from it on every
 * read. Each total starts from quantity times unit price, applies the other amounts and rounds
 * once to two decimals through ConversorHelper.Round. Nothing is cached, so a change to any input
 * shows up on the next read.
 */
using Evvavex.Util;

namespace Jalritor.Impostos.Impostos
{
    public class ItemVenda
    {
        #region Informados
        public int CodChave             { get; set; }
        public int CodEmpresa           { get; set; }
        public int CodProduto           { get; set; }
        public bool Servico             { get; set; }
        public decimal QuantidadeLiquida { get; set; }
        public decimal ValorUnitario    { get; set; }
        public decimal ValorDesconto    { get; set; }
        public decimal ValorAcrescimo   { get; set; }
        public decimal ValorFrete       { get; set; }
        public decimal CustoReposicao   { get; set; }
        public decimal ValorII          { get; set; }
        public int CodRegraICMSInformada { get; set; }
        #endregion

        public decimal ValorTotal
        {
            get
            {
                return ConversorHelper.Round(QuantidadeLiquida * ValorUnitario, 2);
            }
        }

        /// <summary>
        /// Rounding happens once, after the sum, so this can differ by a cent from ValorTotal plus
        /// acréscimo minus desconto; for example 2.5 × 4.333 + 1 − 0.5 = 11.3325 gives 11.33.
        /// </summary>
        public decimal ValorTotal_Desconto_Acrecimo
        {
            get
            {
                return ConversorHelper.Round((QuantidadeLiquida * ValorUnitario) + ValorAcrescimo - ValorDesconto, 2);
            }
        }

        /// <summary>
        /// Adds the frete to the previous formula before rounding; with frete 2 the same example
        /// gives 13.3325, which becomes 13.33.
        /// </summary>
        public decimal ValorTotalLiquido
        {
            get
            {
                return ConversorHelper.Round((QuantidadeLiquida * ValorUnitario) + ValorAcrescimo - ValorDesconto + ValorFrete, 2);
            }
        }
    }
}
