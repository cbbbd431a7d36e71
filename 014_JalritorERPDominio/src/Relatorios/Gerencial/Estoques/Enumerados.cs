/*
 * Option enums for the stock management report. Every enum except the screen-panel one carries a
 * Description label on each member for display.
 */
namespace Jalritor.ERP.Dominio.Relatorios.Gerencial.Estoques
{
    /// <summary>
    /// Holds only nested enums, so callers name them as Enumerados.Analise, Enumerados.Estoque and
    /// so on.
    /// </summary>
    public class Enumerados
    {
        public enum Analise
        {
            [System.ComponentModel.Description("Grupo")]
            Grupo = 1,
            [System.ComponentModel.Description("Produto")]
            Produto = 2,
            [System.ComponentModel.Description("Marca")]
            Marca = 3,
            [System.ComponentModel.Description("Categoria")]
            Categoria = 4
        }
        /// <summary>
        /// Stock quantity filters, each comparing the quantity against zero, numbered from 1.
        /// </summary>
        public enum Estoque
        {
            [System.ComponentModel.Description("Maior que zero")]
            MaiorQueZero = 1,
            [System.ComponentModel.Description("Menor que zero")]
            MenorQueZero = 2,
            [System.ComponentModel.Description("Igual a zero")]
            IgualAZero = 3,
            [System.ComponentModel.Description("Maior/Menor que zero")]
            MaiorMenorQueZero = 4
        }
        /// <summary>
        /// Starts at 0 and has no Description labels, unlike the other enums here. So
        /// default(PainelTela) is EstoqueDisponivel, while a zero value in any other enum here
        /// matches no member.
        /// </summary>
        public enum PainelTela
        {
            EstoqueDisponivel = 0,
            Posicao = 1,
            Movimentacao = 2
        }

        public enum RotatividadeProdutos
        {
            [System.ComponentModel.Description("Com Movimento")]
            ComMovimento = 1,
            [System.ComponentModel.Description("Todos")]
            Quantidade = 2
        }
        /// <summary>
        /// Basis used to value stock, numbered 1 to 4.
        /// </summary>
        public enum TipoCusto
        {
            [System.ComponentModel.Description("Custo")]
            Custo = 1,
            [System.ComponentModel.Description("Custo Médio")]
            CustoMedio = 2,
            [System.ComponentModel.Description("Custo Reposição")]
            CustoReposicao = 3,
            [System.ComponentModel.Description("Valor Comercial")]
            ValorComercial = 4
        }
    }
}
