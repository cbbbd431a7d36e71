using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Turno do agendamento da entrega
    /// </summary>
    public enum AgendamentoEntregasTurno
    {
        /// <summary>
        /// Only morning and afternoon shifts exist; there is no zero value.
        /// </summary>
        [Description("Manhã")]
        Manha = 1,
        [Description("Tarde")]
        Tarde = 2,
    }
}
