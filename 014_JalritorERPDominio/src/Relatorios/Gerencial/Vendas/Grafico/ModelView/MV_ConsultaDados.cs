/*
 * Holds one row of the sales chart query, mapped by column name. ValorLiquido is computed on read,
 * e.g. Valor 100, ValorDevolucao 10 and a discount of 5 give 85.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Grafico.ModelView
{
    public class MV_ConsultaDados
    {
        public int Ano { get; set; }
        public int Mes { get; set; }
        public string Periodo { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorDevolucao { get; set; }
        public decimal ValorTotalDescontoFinanceiro { get; set; }
        public decimal ValorLiquido
        {
            get
            {
                return (Valor - ValorDevolucao - ValorTotalDescontoFinanceiro);
            }
        }
    }
}
