/*
 * Holds cpf as a long, so leading zeros are not written, and nome; [JsonProperty] exposes these
 * internal properties to Newtonsoft.Json.
 */
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Bancos.Caixa.Boleto.Model
{
    internal sealed class PessoaFisica
    {
        [JsonProperty]
        internal long cpf { get; set; }

        [JsonProperty]
        internal string nome { get; set; }
    }
}
