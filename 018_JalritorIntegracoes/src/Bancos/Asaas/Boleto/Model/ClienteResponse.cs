/*
 * Holds customer data read from Asaas: a ClienteResponse wraps the list found under the JSON key
 * data, and each Cliente carries one customer's id, name, document, contact and address fields as
 * strings.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Bancos.Asaas.Boleto.Model
{
    #region Cliente
    internal sealed class ClienteResponse
    {
        /// <summary>
        /// Stays null when the JSON has no data key, and an empty array gives an empty list.
        /// </summary>
        [JsonProperty] internal List<Cliente> data { get; set; }
    }

    internal sealed class Cliente
    {
        /// <summary>
        /// Newtonsoft.Json reads these internal members only because each one carries JsonProperty.
        /// </summary>
        [JsonProperty] internal String id { get; set; }
        [JsonProperty] internal string name { get; set; }
        [JsonProperty] internal string cpfCnpj { get; set; }
        [JsonProperty] internal string email { get; set; }
        [JsonProperty] internal string mobilePhone { get; set; }
        [JsonProperty] internal string address { get; set; }
        [JsonProperty] internal string addressNumber { get; set; }
        [JsonProperty] internal string complement { get; set; }
        [JsonProperty] internal string province { get; set; }
        [JsonProperty] internal string postalCode { get; set; }
        [JsonProperty] internal string externalReference { get; set; }
    }
    #endregion
}
