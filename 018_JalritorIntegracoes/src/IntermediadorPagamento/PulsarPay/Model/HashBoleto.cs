/*
 * Reply carrying a boleto hash, the account's boleto limit, printed and remaining counts, a
 * description and a generation URL.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    internal class HashBoleto
    {
        public string hash_boleto { get; set; }
        public int limiteDeBoletosDaConta { get; set; }
        public int boletosImpressos { get; set; }
        public int restante { get; set; }
        public string descricao { get; set; }
        public string url_geracao { get; set; }
        public string Ultimos5segundos { get; set; }
    }
}
