/*
 * Separates a shipment made from an order from one made from a delivery schedule.
 */
using System.ComponentModel;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public enum TipoExpedicao
    {
        [Description("Pedido")]
        Pedido = 1,
        [Description("Agendamento de Entrega")]
        AgendamentoEntrega = 2
    }
}
