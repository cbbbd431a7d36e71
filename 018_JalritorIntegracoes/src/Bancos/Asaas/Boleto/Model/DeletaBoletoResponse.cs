/*
 * Maps the Asaas reply to a boleto deletion: whether it was deleted and the id it concerns.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Bancos.Asaas.Boleto.Model
{
    internal sealed class DeletaBoletoResponse
    {
        [JsonProperty] internal bool deleted { get; set; }
        [JsonProperty] internal string id { get; set; }
    }
}
