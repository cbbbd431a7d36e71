using System.ComponentModel;

namespace Jalritor.Integracoes.ECommercesDelivery.AnotaMeuPedido
{
    /// <summary>
    /// Delivery kind code of an Anota Meu Pedido order (tipo_entrega); the description is the
    /// order's shipping text.
    /// </summary>
    public enum TipoEntrega
    {
        [Description("Tele-entrega")]
        TeleEntrega = 1,
        [Description("Retirar no estabelecimento")]
        RetirarEstabelecimento = 2
    }
}
