/*
 * Maps a boleto details reply to three strings (identification field, nosso número and bar code)
 * with no parsing or checks.
 */
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Bancos.Asaas.Boleto.Model
{
    internal sealed class DetalhesBoletoResponse
    {
        [JsonProperty] internal string identificationField { get; set; }
        [JsonProperty] internal string nossoNumero { get; set; }
        [JsonProperty] internal string barCode { get; set; }
    }
}
