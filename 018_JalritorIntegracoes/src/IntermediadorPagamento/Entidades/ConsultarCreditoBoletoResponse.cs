/*
 * Result of a boleto credit query, carrying only the transaction id.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.Entidades
{
    public class ConsultarCreditoBoletoResponse
    {
        public int IDTransacao { get; set; }
    }
}
