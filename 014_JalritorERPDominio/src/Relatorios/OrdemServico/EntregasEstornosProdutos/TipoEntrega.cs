/*
 * Filter for the product delivery report: deliveries, reversals, or both.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.OrdemServico.EntregasEstornosProdutos
{
    /// <summary>
    /// Enumerador para Tipo de Entrega
    /// </summary>
    public enum TipoEntrega
    {
        /// <summary>
        /// Ambos is its own value, 1, not a bit combination of Entregas and Estornos.
        /// </summary>
        [Description("Ambos")]
        Ambos = 1,
        [Description("Entregas")]
        Entregas = 2,
        [Description("Estornos")]
        Estornos = 3
    }
}
