/*
 * Ticket priority levels from Baixa at 1 up to Emergencia at 4, so a higher value means more
 * urgent.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelCRM
{
    /// <summary>
    /// Prioridade do Chamado
    /// </summary>
    public enum Prioridade
    {
        [Description("Baixa")]
        Baixa = 1,

        [Description("Média")]
        Media = 2,

        [Description("Alta")]
        Alta = 3,

        [Description("Emergência")]
        Emergencia = 4
    }
}
