/*
 * Postal address with every part as text, used by Cliente and Entrega; RetornaCliente copies all
 * seven parts.
 */
namespace Jalritor.Integracoes.Auryn.Model
{
    class Endereco
    {
        public string cep { get; set; }
        public string rua { get; set; }
        public string numero { get; set; }
        public string bairro { get; set; }
        public string complemento { get; set; }
        public string cidade { get; set; }
        public string estado { get; set; }
    }
}
