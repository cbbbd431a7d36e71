/*
 * Sicoob payer data. CPF or CNPJ goes in the single numeroCpfCnpj field, along with address, state
 * and email.
 */
namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
    class Pagador
    {
        public string numeroCpfCnpj { get; set; }
        public string nome { get; set; }
        public string endereco { get; set; }
        public string bairro { get; set; }
        public string cidade { get; set; }
        public string cep { get; set; }
        public string uf { get; set; }
        public string email { get; set; }
    }
}
