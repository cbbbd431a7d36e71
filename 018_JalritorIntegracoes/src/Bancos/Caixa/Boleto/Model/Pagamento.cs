/*
 * Holds quantidade_permitida, tipo, a Valor and a Percentual pair, and flag_pagamento_parcial for
 * a JSON body; [JsonProperty] makes Newtonsoft.Json serialize these internal properties under
 * their names.
 */
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Bancos.Caixa.Boleto.Model
{
    internal sealed class Pagamento
    {
        [JsonProperty]
        internal int quantidade_permitida { get; set; }

        [JsonProperty]
        internal string tipo { get; set; }

        [JsonProperty]
        internal Valor valor { get; set; }

        [JsonProperty]
        internal Percentual percentual { get; set; }

        [JsonProperty]
        internal string flag_pagamento_parcial { get; set; }
    }
}
