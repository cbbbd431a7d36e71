/*
 * Request model that Unicred Boleto.Gerar fills and serializes to create a title.
 */
using Newtonsoft.Json;
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Unicred.Model
{
    internal class Boleto
    {
        public long beneficiarioVariacaoCarteira { get; set; }
        public string seuNumero { get; set; }
        /// <summary>
        /// A null value drops this field from the JSON. Gerar leaves it null when
        /// PermiteDescontoTitulos is neither 1 nor 2.
        /// </summary>
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)]
        public bool? indicacaoTituloDescontavel { get; set; }
        public double valor { get; set; }
        public string vencimento { get; set; }
        public string codigoParaProtesto { get; set; }
        public string diasParaProtesto { get; set; }
        public Desconto desconto { get; set; }
        public Juros juros { get; set; }
        public Multa multa { get; set; }
        public List<string> mensagensFichaCompensacao { get; set; }
        public Pagador pagador { get; set; }
    }
}
