/*
 * Holds one freight configuration row: an order-value range and the freight charged for it.
 */
namespace Jalritor.ERP.Dominio.RegrasDeNegocio.PedidosConfiguradorFrete.Entidades
{
    public class MV_PedidosConfiguradorFrete
    {
        /// <summary>
        /// When true, saving finds the row by Cod and updates it instead of inserting a new one.
        /// </summary>
        public bool Edit { get; set; }
        public int Cod { get; set; }

        public decimal IntervaloInicialValorPedido { get; set; }

        public decimal IntervaloFinalValorPedido { get; set; }

        public decimal ValorFrete { get; set; }
    }
}
