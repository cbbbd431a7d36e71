using System.ComponentModel;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Visitas
{
    /// <summary>
    /// Enumerador de tipo de período de rota de vendas
    /// </summary>
    public enum TipoPeriodo
    {
        /// <summary>
        /// Which date of the visit the period filter is applied to.
        /// </summary>
        [Description("Data Agendamento")]
        DataAgendamento = 1,
        [Description("Data Criação")]
        DataCriacao = 2,
        [Description("Data Visita")]
        DataVisita = 3
    }
}
