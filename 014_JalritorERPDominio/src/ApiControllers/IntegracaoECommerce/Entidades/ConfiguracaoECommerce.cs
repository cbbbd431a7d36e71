using System.Collections.Generic;

namespace Jalritor.ERP.Dominio.ApiControllers.IntegracaoECommerce.Entidades
{
    /// <summary>
    /// One store's sync settings as PDVSinc posts them: whether its orders (of the store statuses
    /// listed, from the last DiasSincronizacaoPedidos days) and its products are integrated.
    /// </summary>
    public class ConfiguracaoECommerce
    {
        public int Cod { get; set; }
        public List<string> StatusPedidoIntegrar { get; set; }
        public bool IntegrarPedidos { get; set; }
        public bool IntegrarProdutos { get; set; }
        public int DiasSincronizacaoPedidos { get; set; }
    }
}
