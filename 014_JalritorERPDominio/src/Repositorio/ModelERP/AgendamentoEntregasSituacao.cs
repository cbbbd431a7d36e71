/*
 * Stages of a delivery schedule: pending, on a delivery manifest, then delivered. Values start at
 * 1, so 0 matches no stage.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Situação do agendamento da entrega
    /// </summary>
    public enum AgendamentoEntregasSituacao
    {
        [Description("Pendente")]
        Pendente = 1,
        [Description("Em Romaneio de Entrega")]
        RomaneioEntrega = 2,
        [Description("Entregue")]
        Entregue = 3,
    }
}
