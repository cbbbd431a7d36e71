/*
 * Paged list of PulsarPay wallet transactions: page counters, URLs and a data list that the
 * constructor starts empty. per_page is a string here, while ClienteConsultaResponse declares it
 * as int. Transacao is public although its container is internal. Amounts, fees and timestamps are
 * strings, and type, subtype and status each come as an id plus a description.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    internal class ConsultarTransacaoResponse
    {
        public ConsultarTransacaoResponse()
        {
            data = new List<Transacao>();
        }
        public int current_page { get; set; }
        public List<Transacao> data { get; set; }
        public object from { get; set; }
        public int last_page { get; set; }
        public object next_page_url { get; set; }
        public string path { get; set; }
        public string per_page { get; set; }
        public object prev_page_url { get; set; }
        public object to { get; set; }
        public int total { get; set; }
    }

    public class Transacao
    {
        public int transacao_id { get; set; }
        public string transacao_valor { get; set; }
        public string transacao_taxa { get; set; }
        public int transacao_pendente { get; set; }
        public string transacao_created { get; set; }
        public string transacao_update { get; set; }
        public string transacao_executado { get; set; }
        public int transacao_subtipo_id { get; set; }
        public string transacao_subtipo_descricao { get; set; }
        public int transacao_tipo_id { get; set; }
        public string transacao_tipo_descricao { get; set; }
        public int transacao_carteira_id { get; set; }
        public int transacao_status_id { get; set; }
        public string transacao_status_descricao { get; set; }
    }
}
