/*
 * Tracks a payment-intermediary transfer as pending, in progress, finished or cancelled. Cancelled
 * is 5 and no member has 4, so code must not assume consecutive values.
 */
namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    using System.ComponentModel;

    public enum IntermediadorPagamentoStatusTransferencia
    {
        [Description("Pendente")]
        Pendente = 1,

        [Description("Em Andamento")]
        EmAndamento = 2,

        [Description("Finalizado")]
        Finalizado = 3,

        [Description("Cancelado")]
        Cancelado = 5
    }
}
