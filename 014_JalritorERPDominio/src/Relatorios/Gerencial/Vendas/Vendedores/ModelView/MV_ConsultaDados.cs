/*
 * Holds one seller row from the sales query, with code, description, tooltip text, a share
 * percentage and gross and returned values; their difference is ValorLiquido.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Vendas.Vendedores.ModelView
{
    public class MV_ConsultaDados
    {
        public int Cod { get; set; }
        public string Descricao { get; set; }
        public string DescricaoToolTip { get; set; }
        public decimal Perc { get; set; }
        public decimal Valor { get; set; }
        public decimal ValorDevolucao { get; set; }
        public decimal ValorLiquido => this.Valor - this.ValorDevolucao;
    }
}
