/*
 * Holds one row of the brand sales query, with code, parent code, type, year and month, gross
 * value, returns, financial discount, eleven tax amounts and average cost totals; two computed
 * properties derive the tax sum and the net value.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Marcas.ModelView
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
        /// Sum of all eleven tax fields; ValorLiquido below does not subtract it, so the net value
        /// ignores taxes.
        /// </summary>
        public decimal ValorTotalImpostos => (ValorICM + ValorICMSSN + ValorPis + ValorCofins + ValorISSQN + ValorIRRF + ValorINSS + ValorCSLL + ValorDiferencialAliquota + ValorFCP + ValorFCPICMS);
        public decimal ValorLiquido
        {
            get
            {
                // Net is gross minus returns minus financial discount, e.g. 1000 - 100 - 50 = 850.
                return Valor - ValorDevolucao - ValorTotalDescontoFinanceiro;
            }
        }
        public decimal TotalCustoMedio { get; set; }
        public decimal TotalCustoMedioDevolucao { get; set; }
        public decimal Total { get; set; }
        public string Margem { get; set; }
    }
}
