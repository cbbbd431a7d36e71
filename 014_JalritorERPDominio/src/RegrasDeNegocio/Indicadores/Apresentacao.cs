/*
 * Lists the chart styles an indicator can be shown as, from columns at 1 to map at 9, each with a
 * Portuguese label. Nothing is numbered 0, so an unset value matches no style.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Indicadores
{
    public enum Apresentacao
    {
        [Description("Gráfico de Colunas")]
        GraficoColunas = 1,
        [Description("Gráfico de Barras")]
        GraficoBarras = 2,
        [Description("Gráfico de Área")]
        GraficoArea = 3,
        [Description("Gráfico de Linha")]
        GraficoLinha = 4,
        [Description("Gráfico de Pizza")]
        GraficoPizza = 5,
        [Description("Gráfico de Donut")]
        GraficoDonut = 6,
        [Description("Gráfico de Valor")]
        GraficoValor = 7,
        [Description("Gráfico de Tabela")]
        GraficoTabela = 8,
        [Description("Gráfico de Mapa")]
        GraficoMapa = 9
    }
}
