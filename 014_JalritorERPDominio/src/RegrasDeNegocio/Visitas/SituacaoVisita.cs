using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Visitas
{
    /// <summary>
    /// Enumerador da situação do histórico de visitas dos vendedores para os clientes
    /// </summary>
    public enum SituacaoVisita
    {
        /// <summary>
        /// Ambos (3) includes both normal and cancelled visits in the result.
        /// </summary>
        [Description("Normal")]
        Normal = 1,
        [Description("Cancelados")]
        Cancelados = 2,
        [Description("Ambos")]
        Ambos = 3
    }
}
