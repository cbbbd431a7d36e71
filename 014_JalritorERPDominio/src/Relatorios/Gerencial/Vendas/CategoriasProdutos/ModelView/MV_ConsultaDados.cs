/*
 * Row type for the raw SQL query in CategoriasProdutos.CarregaDados. Each row carries one code
 * with its year and month, plus gross, return, discount, tax and average cost values. Two
 * read-only totals are derived from these.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.CategoriasProdutos.ModelView
{
    public class MV_ConsultaDados
    {
        public string Cod { get; set; }
        public string CodPai { get; set; }
        public string Descricao { get; set; }
        public string Tipo { get; set; }
        public string CodProdutos { get; set; }
        public int Ano { get; set; }
        public int Mes { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorDevolucao { get; set; }
        public decimal ValorTotalDescontoFinanceiro { get; set; }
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
        /// Sum of the eleven tax fields above; CarregaDados adds this figure into the cost side of
        /// the margin.
        /// </summary>
        public decimal ValorTotalImpostos { get => ValorICM + ValorICMSSN + ValorPis + ValorCofins + ValorISSQN + ValorIRRF + ValorINSS + ValorCSLL + ValorDiferencialAliquota + ValorFCP + ValorFCPICMS; }
        /// <summary>
        /// Net sale value, e.g. Valor 500, ValorDevolucao 50 and discount 20 give 430. CarregaDados
        /// sums this per period into each line's period value and total.
        /// </summary>
        public decimal ValorLiquido { get { return Valor - ValorDevolucao - ValorTotalDescontoFinanceiro; } }
        public decimal TotalCustoMedio { get; set; }
        public decimal TotalCustoMedioDevolucao { get; set; }
        public decimal Total { get; set; }
        public string Margem { get; set; }
    }
}
