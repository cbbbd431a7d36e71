/*
 * Holds one row of the sales query, filled by Entity Framework's `SqlQuery`, which maps result
 * columns to the settable properties by name. The three get-only properties are computed from the
 * others: net value, total taxes and net average cost.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Cidades.ModelView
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

        public int GrupoEconomico { get; set; }

        /// <summary>
        /// Net value is gross minus returns minus financial discount. For example, 1000 - 100 - 50
        /// = 850.
        /// </summary>
        public decimal ValorLiquido { get => Valor - ValorDevolucao - ValorTotalDescontoFinanceiro; }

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
        /// Adds the eleven tax columns above; the panel subtracts this sum along with net cost when
        /// computing margin.
        /// </summary>
        public decimal ValorTotalImpostos { get => ValorICM + ValorICMSSN + ValorPis + ValorCofins + ValorISSQN + ValorIRRF + ValorINSS + ValorCSLL + ValorDiferencialAliquota + ValorFCP + ValorFCPICMS; }

        public decimal TotalCustoMedio { get; set; }

        public decimal TotalCustoMedioDevolucao { get; set; }

        /// <summary>
        /// Net average cost is the average cost less the cost of returned goods.
        /// </summary>
        public decimal TotalCustoMedioLiquido { get => TotalCustoMedio - TotalCustoMedioDevolucao; }
    }
}
