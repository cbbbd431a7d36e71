/*
 * Flat customer record with contact, document and address fields. Every field except Cod is a
 * string, so values such as CPF, Cep and IdIbge keep any leading zeros or formatting exactly as
 * given.
 */
namespace Jalritor.Integracoes.ECommercesDelivery.Entidades
{
    public class PedidoDeliveryClienteRetorno
    {
        public int Cod { get; set; }
        public string Nome { get; set; }
        public string Telefone { get; set; }
        public string Email { get; set; }
        public string CPF { get; set; }
        public string EnderecoLogradouro { get; set; }
        public string EnderecoNumero { get; set; }
        public string EnderecoComplemento { get; set; }
        public string Bairro { get; set; }
        public string IdIbge { get; set; }
        public string Cep { get; set; }
        public string PontoReferencia { get; set; }
    }
}
