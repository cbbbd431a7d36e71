/*
 * Holds minimo and maximo as doubles; [JsonProperty] lets Newtonsoft.Json serialize these internal
 * properties.
 */
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Bancos.Caixa.Boleto.Model
{
    internal sealed class Valor
    {
        [JsonProperty]
        internal double minimo { get; set; }

        [JsonProperty]
        internal double maximo { get; set; }
    }
}
