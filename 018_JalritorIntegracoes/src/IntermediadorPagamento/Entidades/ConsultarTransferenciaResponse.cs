/*
 * Result of a transfer query: its status, the transfer id, its fee and the related transaction id.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    public class ConsultarTransferenciaResponse
    {
        public StatusTransferencia StatusTransferencia { get; set; }
        public int IDTransferencia { get; set; }
        public decimal TaxaTransferencia { get; set; }
        public int IDTransacao { get; set; }
    }
}
