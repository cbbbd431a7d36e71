/*
 * Status change for one order: event id, platform order code, numeric status, and the cancellation
 * code and reason.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class PedidoStatus
    {
        #region Propriedades
        public string IdEvento { get; set; }
        public string CodPedidoIntegracao { get; set; }
        public int Status { get; set; }
        public int CodCancelamento { get; set; }
        public string MotivoCancelamento { get; set; }
        #endregion
    }
}
