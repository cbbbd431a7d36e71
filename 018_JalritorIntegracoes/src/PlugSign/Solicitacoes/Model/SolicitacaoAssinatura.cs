/*
 * Wire shapes for the PlugSign signature-request call. The request body is SolicitacaoAssinatura,
 * and the response is SolicitacaoAssinaturaRetorno, a message plus a list of Data items with their
 * Sender. Property names are used as the JSON keys exactly as spelled.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.PlugSign.Solicitacoes.Model
{
    public class SolicitacaoAssinatura
    {
        /// <summary>
        /// The request takes a list of addresses, while each returned Data item carries a single
        /// email string.
        /// </summary>
        public List<string> email { get; set; }
        public string message { get; set; }
        public string subject { get; set; }
        /// <summary>
        /// Date fields are kept as strings and passed through without parsing.
        /// </summary>
        public string expire_date { get; set; }
        public bool chain { get; set; }
        public int folder { get; set; }
        public string name { get; set; }
        public string file { get; set; }
    }

    public class SolicitacaoAssinaturaRetorno
    {
        public List<Data> data { get; set; }
        public string message { get; set; }
    }

    public class Data
    {
        public int id { get; set; }
        public string signing_key { get; set; }
        public string document { get; set; }
        public string email { get; set; }
        public string message { get; set; }
        public Sender sender { get; set; }
        public string expire_date { get; set; }
        public string send_time { get; set; }
        public string update_time { get; set; }
        public string created_at { get; set; }
        /// <summary>
        /// EnviarSolicitacoes maps only SIGNED, PENDING, CANCELLED and DECLINED from this text.
        /// </summary>
        public string status { get; set; }
    }

    public class Sender
    {
        public int id { get; set; }
        public string name { get; set; }
        public string last_name { get; set; }
        public string email { get; set; }
        public string phone { get; set; }
        public List<string> permissions { get; set; }
        public bool recieve_email { get; set; }
        public bool recieve_whatsapp { get; set; }
    }
}
