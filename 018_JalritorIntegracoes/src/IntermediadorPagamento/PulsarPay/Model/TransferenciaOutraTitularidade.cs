/*
 * Body that TransferirOutraTitularidade posts to transferencia/favorecido; each bank field is a
 * string taken from the client's bank data, and tp_conta_id is always set to 1 there.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    internal class TransferenciaOutraTitularidade
    {
        public int carteira_id { get; set; }
        public string valor { get; set; }
        public string documento { get; set; }
        public string agencia { get; set; }
        public string dv_agencia { get; set; }
        public int tp_conta_id { get; set; }
        public string conta_bancaria { get; set; }
        public string dv_conta_bancaria { get; set; }
        public string nome_conta { get; set; }
        public string compensacao { get; set; }
    }
}
