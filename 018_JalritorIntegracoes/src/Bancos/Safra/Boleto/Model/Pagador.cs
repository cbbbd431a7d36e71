/*
 * Payer part of the request with its address. The AjustaCampos methods cut the text fields to the
 * sizes passed to the helpers and leave email, description, tipoPessoa and uf unchanged. Pagador
 * inherits AjustaCampos from PagadorBeneficiario, which does not touch endereco, so the caller
 * must also adjust the address.
 */
using Jalritor.Integracoes.Bancos.Helpers;

namespace Jalritor.Integracoes.Bancos.Safra.Boleto.Model
{
    public sealed class Pagador : PagadorBeneficiario
    {
        public string email { get; set; }
    }

    public class PagadorBeneficiario
    {
        public string description { get; set; }
        public string nome { get; set; }
        public char tipoPessoa { get; set; }
        public string numeroDocumento { get; set; }
        public Endereco endereco { get; set; }

        public void AjustaCampos()
        {
            // The helper receives start 0 and length 30 for the name.
            nome = TextoHelperBancos.RemoveCaracteresEspeciaisSubstring(nome, 0, 30);
            // Digits are kept and cut at 14, enough for a CNPJ as well as a CPF.
            numeroDocumento = Evvavex.Util.TextoHelper.Substring(Evvavex.Util.TextoHelper.SomenteNumeros(numeroDocumento), 0, 14);
        }
    }

    public sealed class Endereco
    {
        public string logradouro { get; set; }
        public string bairro { get; set; }
        public string cidade { get; set; }
        public string uf { get; set; }
        public string cep { get; set; }

        public void AjustaCampos()
        {
            // The sizes passed are 40 for the street, 10 for the district and 15 for the city.
            logradouro = TextoHelperBancos.RemoveCaracteresEspeciaisSubstring(logradouro, 0, 40);
            bairro = TextoHelperBancos.RemoveCaracteresEspeciaisSubstring(bairro, 0, 10);
            cidade = TextoHelperBancos.RemoveCaracteresEspeciaisSubstring(cidade, 0, 15);
            // Digits only, cut at 8.
            cep = Evvavex.Util.TextoHelper.Substring(Evvavex.Util.TextoHelper.SomenteNumeros(cep), 0, 8);
        }
    }
}
