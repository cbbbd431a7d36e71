/*
 * Per-client sales row holding period keys, contact data, last sale date, gross, return and
 * discount values, eleven tax fields and average costs. Three read-only properties derive total
 * tax, net sale value and net cost from the stored fields.
 */
using System;

namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Clientes.ModelView
{
    public class MV_ConsultaDados
    {
        public string Cod { get; set; }  
        public string CodPai { get; set; }  
        public string Descricao { get; set; }
        public string Telefone { get; set; }
        public string Tipo { get; set; }
        public string CodClientes { get; set; }
        public DateTime DataUltimaVenda { get; set; }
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
        /// Adds all eleven tax amounts declared above.
        /// </summary>
        public decimal ValorTotalImpostos { get => ValorICM + ValorICMSSN + ValorPis + ValorCofins + ValorISSQN + ValorIRRF + ValorINSS + ValorCSLL + ValorDiferencialAliquota + ValorFCP + ValorFCPICMS; }
        /// <summary>
        /// Gross value less returns and financial discount, e.g. 500 - 50 - 20 = 430.
        /// </summary>
        public decimal ValorLiquido { get => Valor - ValorDevolucao - ValorTotalDescontoFinanceiro; }
        public decimal TotalCustoMedio { get; set; }
        public decimal TotalCustoMedioDevolucao { get; set; }
        /// <summary>
        /// Average cost of goods sold less that of returned goods, e.g. 300 - 30 = 270.
        /// </summary>
        public decimal TotalCustoMedioLiquido { get => TotalCustoMedio - TotalCustoMedioDevolucao; }
        public decimal Total { get; set; }
        public string Margem { get; set; }
        public int GrupoEconomico { get; set; }
    }
}
