/*
 * Flat order record with an API key, event id, order code, reference id, status, and cancellation
 * code and reason. There is no constructor logic.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class PedidoDelivery
    {
        public string ChaveAPIAnotaMeuPedido { get; set; }

        public string IdEvento { get; set; }

        public int CodPedido { get; set; }

        public long IdReferenciaPedido { get; set; }

        public int Status { get; set; }

        public int CodCancelamento { get; set; }

        public string MotivoCancelamento { get; set; }
    }
}
