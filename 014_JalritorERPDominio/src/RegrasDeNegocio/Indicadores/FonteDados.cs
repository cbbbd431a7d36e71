/*
 * Lists where an indicator takes its data from. The values are not declared in numeric order, yet
 * 1 to 8 are each used exactly once, so the next unused number is 9.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum FonteDados
    {
        [Description("Notas (Valor)")]
        NotasValor = 1,
        [Description("Notas (Quantidade)")]
        NotasQuantidade = 2,
        [Description("Pedidos (Valor)")]
        PedidosValor = 5,
        [Description("Pedidos (Quantidade)")]
        PedidosQuantidade = 6,
        [Description("Financeiro (Movimentação por Regime de Caixa)")]
        FinanceiroMovimentacaoRegimeCaixa = 3,
        [Description("Financeiro (DRE)")]
        FinanceiroDRE = 8,
        [Description("Consulta SQL")]
        SQLConsulta = 4,
        [Description("Operações entre Indicadores")]
        OperacoesEntreIndicadores = 7
    }
}
