/*
 * Holds an acao string and a nullable numero_dias; [JsonProperty] lets Newtonsoft.Json serialize
 * these internal properties.
 */
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Bancos.Caixa.Boleto.Model
{
    internal sealed class PosVencimento
    {
        [JsonProperty]
        internal string acao { get; set; }

        [JsonProperty]
        internal int? numero_dias { get; set; }
    }
}
