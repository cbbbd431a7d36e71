/*
 * Flat records for a PulsarPay boleto lookup. BoletoResponse describes one boleto with its client,
 * dates, amounts, status and registration status, using boleto_ and cliente_ prefixes.
 * CreditoBoleto describes a credit entry linked to a boleto, with client, nosso número, payment
 * and due dates, wallet name, transaction subtype, fee and net value. Amounts and dates arrive as
 * strings and need parsing. The nullable ints can hold a JSON null, and fields typed object can
 * hold any JSON value, so they need a type check before use.
 */
namespace Jalritor.Integracoes.IntermediadorPagamento.PulsarPay.Model
{
    internal class BoletoResponse
    {
        public int boleto_id { get; set; }
        public object boleto_controle_externo { get; set; }
        public int boleto_cliente_id { get; set; }
        public string boleto_nosso_numero { get; set; }
        public string boleto_digito_verificador { get; set; }
        public string cliente_nome_unificado { get; set; }
        public string boleto_nome_cliente { get; set; }
        public object boleto_nome_fantasia_cliente { get; set; }
        public string boleto_documento_cliente { get; set; }
        public string cliente_email { get; set; }
        /// <summary>
        /// Nullable so that a JSON null fits here.
        /// </summary>
        public int? boleto_cliente_endereco_id { get; set; }
        public string boleto_vencimento { get; set; }
        public object boleto_data_registro { get; set; }
        public string boleto_created_at { get; set; }
        public string boleto_valor_pago { get; set; }
        public string boleto_data_pagamento { get; set; }
        public string credito_valor { get; set; }
        /// <summary>
        /// Typed object while the neighbouring amounts are strings, so read it with a type check.
        /// </summary>
        public object boleto_valor { get; set; }
        public string boleto_desconto { get; set; }
        public string boleto_juros { get; set; }
        public string boleto_multa { get; set; }
        public object boleto_juros_perc { get; set; }
        public object boleto_multa_perc { get; set; }
        /// <summary>
        /// The digitable line is object, not string, so it must be converted before it is copied
        /// into Boleto.LinhaDigitavelPulsarPay.
        /// </summary>
        public object boleto_linha_digitavel { get; set; }
        public object boleto_liquidacao { get; set; }
        public int boleto_credito_id { get; set; }
        public int? boleto_carne_id { get; set; }
        public int boleto_retencao { get; set; }
        public string boleto_descricao { get; set; }
        public object boleto_instrucao_1 { get; set; }
        public string boleto_taxas { get; set; }
        /// <summary>
        /// Status id and its description come as a pair; the registration status has its own pair
        /// below.
        /// </summary>
        public int boleto_status_id { get; set; }
        public string boleto_status_descricao { get; set; }
        public int boleto_registro_status_id { get; set; }
        public string boleto_registro_status_descricao { get; set; }
    }

    internal class CreditoBoleto
    {
        public string cliente_nome_unificado { get; set; }
        public int credito_id { get; set; }
        public string credito_valor { get; set; }
        public string credito_created_at { get; set; }
        public string credito_updated_at { get; set; }
        /// <summary>
        /// Nullable so that a missing transaction id can be represented.
        /// </summary>
        public int? credito_transacao_id { get; set; }
        public string cliente_nome { get; set; }
        public object cliente_nome_fantasia { get; set; }
        public string cliente_documento { get; set; }
        public string boleto_nosso_numero { get; set; }
        public string boleto_valor_pago { get; set; }
        public object boleto_controle_externo { get; set; }
        /// <summary>
        /// Uses the plural boletos_ prefix, unlike boleto_data_registro next to it.
        /// </summary>
        public string boletos_data_pagamento { get; set; }
        public string boleto_data_registro { get; set; }
        public string boletos_data_vencimento { get; set; }
        public string carteira_nome { get; set; }
        public string transacao_subtipo_descricao { get; set; }
        public string transacao_taxa { get; set; }
        public string status_descricao { get; set; }
        public string transacao_valor_liquido { get; set; }
    }
}
