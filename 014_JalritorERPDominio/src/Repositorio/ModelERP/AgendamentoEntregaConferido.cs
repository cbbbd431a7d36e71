using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// Enumerador de opções entregue/conferido.
    /// </summary>
    public enum AgendamentoEntregaConferido
    {
        [Description("Todos")]
        Todos = 0,

        [Description("Conferidos")]
        Conferidos = 1,

        [Description("Não Conferidos")]
        NaoConferidos = 2
    }
}
