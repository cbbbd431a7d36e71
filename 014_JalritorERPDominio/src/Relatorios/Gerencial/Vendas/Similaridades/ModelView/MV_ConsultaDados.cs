/*
 * Holds one row of the similarity-group sales query, with code, parent group, year and month,
 * gross and returned values and average cost totals.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Similaridades.ModelView
{
    public class MV_ConsultaDados
    {
        public string Cod { get; set; }
        public string SimilaridadePai { get; set; }
        public string Descricao { get; set; }
        public string Tipo { get; set; }
        public int Ano { get; set; }
        public int Mes { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorDevolucao { get; set; }
        /// <summary>
        /// Net only subtracts returns, e.g. 500 - 80 = 420; unlike the brand row there is no
        /// financial discount term.
        /// </summary>
        public decimal ValorLiquido => this.Valor - this.ValorDevolucao;
        public decimal TotalCustoMedio { get; set; }
        public decimal TotalCustoMedioDevolucao { get; set; }
        public decimal Total { get; set; }
        public string Margem { get; set; }
    }
}
