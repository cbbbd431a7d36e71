/*
 * Which service-order date the report period filters on: opening, forecast or closing, with
 * display Descriptions.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.OrdemServico.EntregasEstornosProdutos
{
    /// <summary>
    /// Enumerador para Tipo de Período
    /// </summary>
    public enum TipoPeriodo
    {
        [Description("Abertura")]
        Abertura = 1,
        [Description("Previsão")]
        Previsao = 2,
        [Description("Fechamento")]
        Fechamento = 3
    }
}
