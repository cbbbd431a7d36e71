using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Relatorios.AuxiliarCompras.Entidades
{
    /// <summary>
    /// Enumerador de opções para Estoque Atual ou Disponível
    /// </summary>
    public enum EstoqueAtualDisponivel
    {
        /// <summary>
        /// Atual, é o estoque total em mãos
        /// </summary>
        [Description("Atual")]
        Atual = 1,
        /// <summary>
        /// Disponível, é o estoque total descontando pedidos de venda e entregas futuras
        /// </summary>
        [Description("Disponivel")]
        Disponivel = 2
    }
}
