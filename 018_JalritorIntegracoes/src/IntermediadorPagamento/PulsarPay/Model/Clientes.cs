/*
 * Request shape for a PulsarPay client: the constructor fills cliente and endereco so both nested
 * objects are serialized, and nro is a string, so a numeric street number must be converted first.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    internal class Clientes
    {
        public Clientes()
        {
            cliente = new Cliente();
            endereco = new Endereco();
        }
        public Cliente cliente { get; set; }
        public Endereco endereco { get; set; }
        public string ibge_code { get; set; }
        public int cliente_id { get; set; }
    }

    internal class Endereco
    {
        public string cep { get; set; }
        public string bairro { get; set; }
        public string endereco { get; set; }
        public string nro { get; set; }
        public object complemento { get; set; }
    }
}
