using System;
using System.Collections.Generic;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using Newtonsoft.Json;

namespace Jalritor.Integracoes.Bancos.Asaas.Boleto.Model
{
    #region Consulta Boleto
    /// <summary>
    /// One page of a slip query. When hasMore is true, further pages exist beyond this list.
    /// </summary>
    internal sealed class ConsultaBoletoResponse
    {
        [JsonProperty] internal bool hasMore { get; set; }
        /// <summary>
        /// Newtonsoft matches names case-insensitively when reading, so this binds to "data"
        /// despite the capital D.
        /// </summary>
        [JsonProperty] internal List<BoletoConsulta> Data { get; set; }
    }
    internal sealed class BoletoConsulta
    {
        [JsonProperty] internal string nossoNumero { get; set; }
        [JsonProperty] internal string customer { get; set; }
        [JsonProperty] internal string status { get; set; }
        [JsonProperty] internal string billingType { get; set; }
        [JsonProperty] internal decimal value { get; set; }
        [JsonProperty] internal decimal netValue { get; set; }
        [JsonProperty] internal DateTime originalDueDate { get; set; }
        /// <summary>
        /// The DateTime fields are not nullable. A missing field leaves DateTime.MinValue, and a
        /// JSON null payment date is ignored and leaves DateTime.MinValue.
        /// </summary>
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)] internal DateTime clientPaymentDate { get; set; }
        [JsonProperty(NullValueHandling = NullValueHandling.Ignore)] internal DateTime paymentDate { get; set; }
        [JsonProperty] internal string description { get; set; }
        /// <summary>
        /// A count of days, so it defaults to 0 when absent.
        /// </summary>
        [JsonProperty] internal int daysAfterDueDateToRegistrationCancellation { get; set; }
        [JsonProperty] internal bool postalService { get; set; }
        [JsonProperty] internal string externalReference { get; set; }
        [JsonProperty] internal Discount discount { get; set; }
        [JsonProperty] internal Interest interest { get; set; }
        [JsonProperty] internal Fine fine { get; set; }
    }

    /// <summary>
    /// Discount given until dueDateLimitDays before the due date; type says whether value is an
    /// amount or a percentage.
    /// </summary>
    internal sealed class Discount
    {
        [JsonProperty] internal decimal value { get; set; }
        [JsonProperty] internal int dueDateLimitDays { get; set; }
        [JsonProperty] internal string type { get; set; }
    }

    /// <summary>
    /// Monthly late interest charged after the due date.
    /// </summary>
    internal sealed class Interest
    {
        [JsonProperty] internal decimal value { get; set; }
        [JsonProperty] internal string type { get; set; }
    }

    /// <summary>
    /// Fine charged once the boleto is overdue.
    /// </summary>
    internal sealed class Fine
    {
        [JsonProperty] internal decimal value { get; set; }
        [JsonProperty] internal string type { get; set; }
    }
    #endregion
}
