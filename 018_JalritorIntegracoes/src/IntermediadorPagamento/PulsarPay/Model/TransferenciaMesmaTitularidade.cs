/*
 * Body that TransferirMesmaTitularidade posts to transferencia/responsavel; valor holds a
 * preformatted string.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    class TransferenciaMesmaTitularidade
    {
        public int carteira_id { get; set; }
        public string valor { get; set; }
        public int conta_bancaria_id { get; set; }
    }
}
