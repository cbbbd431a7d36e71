using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Tipos de Controle de Custo Médio em Terceiros
    /// </summary>
    public enum CustoMedioEmTerceiros
    {
        /// <summary>
        /// Selects which average cost applies to stock held at third parties.
        /// </summary>
        [Description("Custo Médio Estoque Próprio")]
        CustoMedioEstoqueProprio = 1,
        [Description("Custo Médio das Notas")]
        CustoMedioNotas = 2
    }
}
