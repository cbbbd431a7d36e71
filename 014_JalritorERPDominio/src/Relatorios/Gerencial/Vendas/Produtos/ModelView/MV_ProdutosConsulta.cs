/*
 * Holds one row of the product-sales query: its code, parent and level, type, product codes,
 * period (Ano, Mes), and the amounts for sales, returns, financial discount, each tax and average
 * cost. Two read-only properties derive the total tax and the net sale from those amounts.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Produtos.ModelView
{
    public class MV_ProdutosConsulta
    {
        public string Cod { get; set; }
        public string CodPai { get; set; }
        public string Descricao { get; set; }
        public string NivelGrupo { get; set; }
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
        /// Adds the eleven tax fields. For example, ICM 10, Pis 2 and Cofins 3 with all other taxes
        /// zero give 15.
        /// </summary>
        public decimal ValorTotalImpostos { get => ValorICM + ValorICMSSN + ValorPis + ValorCofins + ValorISSQN + ValorIRRF + ValorINSS + ValorCSLL + ValorDiferencialAliquota + ValorFCP + ValorFCPICMS; }
        /// <summary>
        /// Net sale is the gross value minus returns and financial discount, with taxes left in.
        /// For example, 1000 - 100 - 50 = 850.
        /// </summary>
        public decimal ValorLiquido { get => Valor - ValorDevolucao - ValorTotalDescontoFinanceiro; }

        public decimal TotalCustoMedio { get; set; }
        public decimal TotalCustoMedioDevolucao { get; set; }

    }
}
