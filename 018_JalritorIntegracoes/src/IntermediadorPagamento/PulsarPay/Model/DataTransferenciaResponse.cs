/*
 * One transfer record as PulsarPay returns it: the wallet, the destination account (agency,
 * account, check digits, holder name, bank), the amount, the previous balance, timestamps and
 * status. Money and dates are strings. transferencia_transacao_id is object, so it may hold null
 * or any JSON type. The status id uses the plural transferencias_ prefix.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    internal class DataTransferenciaResponse
    {
        public int transferencia_id { get; set; }
        public int transferencia_carteira_id { get; set; }
        public string transferencia_carteira_titulo { get; set; }
        public string transferencia_externa_transacao_subtipo { get; set; }
        public object transferencia_transacao_id { get; set; }
        public string hash { get; set; }
        public int transferencia_conta_bancaria_id { get; set; }
        public string transferencia_agencia { get; set; }
        public string transferencia_dv_agencia { get; set; }
        public string transferencia_conta_bancaria { get; set; }
        public string transferencia_dv_conta_bancaria { get; set; }
        public string transferencia_nome_conta { get; set; }
        public string transferencia_banco_descricao { get; set; }
        public string transferencia_banco_compensacao { get; set; }
        public string transferencia_valor { get; set; }
        public string transferencia_saldo_anterior { get; set; }
        public string transferencia_created_at { get; set; }
        public string transferencia_updated_at { get; set; }
        public int transferencias_status_id { get; set; }
        public string transferencia_status_descricao { get; set; }
    }
}
