/*
 * Holds one row of the sales query for a code, year and month, with the gross value, returns,
 * financial discount, each tax and the average costs. Derived properties give the net value, total
 * tax and net cost that the panel sums.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Atividades.ModelView
{
    public class MV_ConsultaDados
    {

        public string Cod { get; set; }
        public string CodPai { get; set; }
        public string Descricao { get; set; }
        public string Tipo { get; set; }
        public int Ano { get; set; }
        public int Mes { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorDevolucao { get; set; }
        public decimal ValorTotalDescontoFinanceiro { get; set; }
        /// <summary>
        /// Net of returns and financial discount: Valor 1000, ValorDevolucao 100 and
        /// ValorTotalDescontoFinanceiro 50 give 850. This value fills the period values and
        /// Faturamento.
        /// </summary>
        public decimal ValorLiquido { get { return Valor - ValorDevolucao - ValorTotalDescontoFinanceiro; } }
        public decimal ValorICM { get; set; }
        public decimal ValorICMSSN { get; set; }
        public decimal ValorPis { get; set; }
        public decimal ValorCofins { get; set; }
        public decimal ValorISSQN { get; set; }
        public decimal ValorIRRF { get; set; }
        public decimal ValorINSS { get; set; }
        public decimal ValorCSLL { get; set; }
        public decimal ValorDiferencialAliquota { get; set; }
        public decimal ValorFCP { get; set; }
        public decimal ValorFCPICMS { get; set; }
        /// <summary>
        /// Sum of the eleven tax fields, which feeds TotalImpostos in the margin formula.
        /// </summary>
        public decimal ValorTotalImpostos
        {
            get
            {
                return ValorICM + ValorICMSSN + ValorPis + ValorCofins + ValorISSQN + ValorIRRF + ValorINSS + ValorCSLL + ValorDiferencialAliquota + ValorFCP + ValorFCPICMS;
            }
        }

        public decimal TotalCustoMedio { get; set; }
        public decimal TotalCustoMedioDevolucao { get; set; }
        /// <summary>
        /// Cost minus returned cost, summed into CustoMedioLiquido for the margin.
        /// </summary>
        public decimal TotalCustoMedioLiquido { get { return TotalCustoMedio - TotalCustoMedioDevolucao; } }
    }
}
