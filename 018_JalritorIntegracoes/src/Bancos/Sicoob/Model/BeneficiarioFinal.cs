/*
 * The avalista's document and name, sent as beneficiarioFinal when a boleto is registered.
 */
namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
    class BeneficiarioFinal
    {
        public string numeroCpfCnpj { get; set; }
        public string nome { get; set; }
    }
}
