/*
 * Paged result of a PulsarPay client lookup: current and last page, page size, total, page URLs
 * and a data list of DatumConsulta records. The constructor starts data as an empty list, so a
 * fresh instance can be iterated without a null check.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    internal class ClienteConsultaResponse
    {
        internal ClienteConsultaResponse()
        {
            data = new List<DatumConsulta>();
        }
        public int current_page { get; set; }
        public List<DatumConsulta> data { get; set; }
        public object from { get; set; }
        public int last_page { get; set; }
        public object next_page_url { get; set; }
        public string path { get; set; }
        public int per_page { get; set; }
        public object prev_page_url { get; set; }
        public object to { get; set; }
        public int total { get; set; }
    }

    internal class DatumConsulta
    {
        public int id { get; set; }
        public string nome { get; set; }
        /// <summary>
        /// Fields typed object accept whatever JSON value arrives, including null, so they need a
        /// cast or type check before use; the strings and ints beside them have fixed types.
        /// </summary>
        public object nome_fantasia { get; set; }
        public string documento { get; set; }
        public string data_nascimento { get; set; }
        public string email { get; set; }
        public object telefone { get; set; }
        public object celular { get; set; }
        public object skype { get; set; }
        public object controle_externo { get; set; }
        public object observacoes { get; set; }
        public object logo { get; set; }
        public bool ativo { get; set; }
        public string created_at { get; set; }
        public string updated_at { get; set; }
        public int conta_id { get; set; }
        public int endereco_id { get; set; }
        public bool validado { get; set; }
        public int? pessoa_id { get; set; }
    }
}
