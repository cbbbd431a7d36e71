using System.ComponentModel;

namespace Jalritor.Integracoes.ECommercesDelivery
{
    /// <summary>
    /// Where a delivery order stands in the ERP, whichever platform it came from; each platform's
    /// own states are mapped onto these (its number is kept as the order's Status).
    /// </summary>
    public enum StatusPedido
    {
        [Description("Aguardando")]
        Aguardando = 1,
        [Description("Visualizado")]
        Visualizado = 2,
        [Description("Confirmado")]
        Confirmado = 3,
        [Description("Aprovado")]
        Aprovado = 4,
        [Description("Integrado")]
        Integrado = 5,
        [Description("Impresso")]
        Impresso = 6,
        [Description("Iniciado")]
        Iniciado = 7,
        [Description("Em preparação")]
        EmPreparacao = 8,
        [Description("Pedido pronto")]
        PedidoPronto = 9,
        [Description("Envio para entrega")]
        EnvioDelivery = 10,
        [Description("Saída")]
        Saida = 11,
        [Description("Saiu para entrega")]
        SaiuParaEntrega = 12,
        [Description("Entregue")]
        Entregue = 13,
        [Description("Entregue pelo entregador")]
        EntregueDelivery = 14,
        [Description("Concluído")]
        Concluido = 15,
        [Description("Finalizado")]
        Finalizado = 16,
        [Description("Cancelado")]
        Cancelado = 17
    }
}
