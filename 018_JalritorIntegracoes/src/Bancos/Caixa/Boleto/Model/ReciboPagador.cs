/*
 * Holds a list of Mensagem under mensagem; [JsonProperty] lets Newtonsoft.Json serialize this
 * internal property.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Caixa.Boleto.Model
{
    internal sealed class ReciboPagador
    {
        [JsonProperty]
        internal List<Mensagem> mensagem { get; set; }
    }
}
