/*
 * Holds one row of the sales query, one code, year and month, whose values Empresas sums per
 * period.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Empresas.ModelView
{
    public class MV_ConsultaDados
    {
        public string Cod { get; set; }
        public string Descricao { get; set; }
        public int Ano { get; set; }
        public int Mes { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorDevolucao { get; set; }
        public decimal ValorTotalDescontoFinanceiro { get; set; }
        /// <summary>
        /// Net value, computed and not read from the query, e.g. 100 - 10 - 5 = 85.
        /// </summary>
        public decimal ValorLiquido { get { return Valor - ValorDevolucao - ValorTotalDescontoFinanceiro; } }
        public decimal TotalCustoMedio { get; set; }
        public decimal Total { get; set; }
    }
}
