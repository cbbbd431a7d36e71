/*
 * Gives the state of a cash register: open, closed, or awaiting checking, numbered 1 to 3.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum StatusCaixa
    {
        [Description("Aberto")]
        Aberto = 1,
        [Description("Fechado")]
        Fechado = 2,
        [Description("Aguardando Conferência")]
        AguardandoConferência = 3
    }
}
