/*
 * Final-beneficiary block of the boleto request. Boleto.BeneficiarioFinal fills only documento,
 * tipoPessoa and nome, so the address and contact fields stay null and are omitted when
 * serialized.
 */
namespace Jalritor.Integracoes.Bancos.Sicredi.APICobranca.Model
{
    class BeneficiarioFinal
    {
        public string documento { get; set; }
        public string tipoPessoa { get; set; }
        public string nome { get; set; }
        public string logradouro { get; set; }
        public string complemento { get; set; }
        public string numeroEndereco { get; set; }
        public string cidade { get; set; }
        public string uf { get; set; }
        public string cep { get; set; }
        public string telefone { get; set; }
        public string email { get; set; }
    }
}
