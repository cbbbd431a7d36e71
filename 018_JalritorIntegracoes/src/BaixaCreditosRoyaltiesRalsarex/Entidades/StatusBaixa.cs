/*
 * Caller-owned result that the debit, status and cancellation calls fill in, since they return no
 * values.
 */
namespace Jalritor.Integracoes.BaixaCreditosRoyaltiesRalsarex.Entidades
{
    public class StatusBaixa
    {
        public Status Status { get; set; }
        public string Mensagem { get; set; }
        public string MensagemErro { get; set; }
        public int? Quantidade { get; set; }
        public string DataCriacao { get; set; }
    }
}
