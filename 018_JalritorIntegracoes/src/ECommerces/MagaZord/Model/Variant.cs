/*
 * JSON shape of a product variant with its code, name, optional EAN, derivations and store ids.
 */
using Evvavex.Serialization.Json;
using Evvavex.Util;
using Jalritor.Integracoes.ECommerces.Entidades;
using Jalritor.Integracoes.ECommerces.MagaZord.Model;
using Jalritor.Util.UI.Mensagens.Exception;
using System.Collections.Generic;
using System.Net.Http;
using Jalritor.Integracoes.ECommerces.Excecao;
using Jalritor.Integracoes.ECommerces.MagaZord.Metodos;
using Jalritor.Util.API;
using Jalritor.Util.API.Entidades;

namespace Jalritor.Integracoes.ECommerces.MagaZord.Model
{
    class Variant
    {
        /// <summary>
        /// Both lists start empty rather than null.
        /// </summary>
        public Variant()
        {
            this.derivacoes = new List<Derivacao>();
            this.lojas = new List<int>();
        }

        public string codigo { get; set; }
        public string nome { get; set; }
        /// <summary>
        /// A null ean is left out of the serialized JSON instead of being written as null.
        /// </summary>
        [Newtonsoft.Json.JsonProperty(NullValueHandling = Newtonsoft.Json.NullValueHandling.Ignore)]
        public string ean { get; set; }
        public List<Derivacao> derivacoes { get; set; }
        public List<int> lojas { get; set; }
    }
}
