/*
 * Describes one line item of a receipt, linked to it through ChaveAcesso. The quantity and amounts
 * are decimals, while the code, unit and descriptions are text.
 */
namespace Jalritor.SAT.Extrato.ModelView
{
    public class MV_ExtratoCfe_Produtos
    {
        public string ChaveAcesso { get; set; }

        public string Codigo { get; set; }

        public string Descricao { get; set; }

        /// <summary>
        /// Full-width description, kept alongside the regular Descricao.
        /// </summary>
        public string DescricaoLinhaInteira { get; set; }

        public decimal Quantidade { get; set; }

        public string Unidade { get; set; }

        public decimal ValorUnitario { get; set; }

        public decimal ValorTotal { get; set; }

        public decimal ValorDesconto { get; set; }

        public string InfoAdicionais { get; set; }
    }
}
