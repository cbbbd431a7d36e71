/*
 * Holds cnpj as a long, so leading zeros are not written, and razao_social; [JsonProperty] exposes
 * these internal properties to Newtonsoft.Json.
 */
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Bancos.Caixa.Boleto.Model
{
    internal sealed class PessoaJuridica
    {
        [JsonProperty]
        internal long cnpj { get; set; }

        [JsonProperty]
        internal string razao_social { get; set; }
    }
}
