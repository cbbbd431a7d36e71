/*
 * Describes the JSON boleto request the bank takes. Boleto wraps everything under one data
 * property. DadosBoleto nests the payer and guarantor (each a Pessoa with a TipoPessoa, plus an
 * Endereco), the protest, credit-bureau, interest, fine, discount and divergent-payment blocks,
 * and a list of per-slip entries. Beneficiario reuses TipoPessoa and Endereco. Property names are
 * the JSON keys, so renaming one changes what is sent.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Itau.Model
{
    /// <summary>
    /// The boleto request the bank takes: { "data": ... }.
    /// </summary>
    class Boleto
    {
        /// <summary>
        /// Created along with the object, so callers can fill data's members at once without
        /// creating it first.
        /// </summary>
        public Data data { get; set; } = new Data();
    }

    /// <summary>
    /// Who issues the boleto: the account (id_beneficiario), its name, kind of person and address.
    /// </summary>
    class Beneficiario
    {
        public string id_beneficiario { get; set; }
        public string nome_cobranca { get; set; }
        /// <summary>
        /// Unlike data in Boleto, these nested objects start null, so the code that fills a
        /// Beneficiario must create each one.
        /// </summary>
        public TipoPessoa tipo_pessoa { get; set; }
        public Endereco endereco { get; set; }
    }

    /// <summary>
    /// The boleto's data: kind, wallet, amounts (in cents, zero-padded), payer, guarantor,
    /// interest, fine, discounts, protest and credit-bureau report, and its individual slips.
    /// </summary>
    class DadosBoleto
    {
        public string descricao_instrumento_cobranca { get; set; }
        public string tipo_boleto { get; set; }
        public string forma_envio { get; set; }
        public string codigo_carteira { get; set; }
        public int codigo_tipo_vencimento { get; set; }
        /// <summary>
        /// Amounts are strings, not numbers: in cents and zero-padded per the class comment, so R$
        /// 150,00 becomes the digits 15000 with zeros added on the left.
        /// </summary>
        public string valor_total_titulo { get; set; }
        public string codigo_especie { get; set; }
        public string descricao_especie { get; set; }
        public string codigo_aceite { get; set; }
        public string data_emissao { get; set; }
        public string valor_abatimento { get; set; }
        public bool desconto_expresso { get; set; }
        public string texto_uso_beneficiario { get; set; }
        /// <summary>
        /// Every nested block below starts null, so each must be created by the code that fills the
        /// request.
        /// </summary>
        public Protesto protesto { get; set; }
        public Negativacao negativacao { get; set; }
        public Pagador pagador { get; set; }
        public SacadorAvalista sacador_avalista { get; set; }
        public Juros juros { get; set; }
        public Multa multa { get; set; }
        public Desconto desconto { get; set; }
        public RecebimentoDivergente recebimento_divergente { get; set; }
        /// <summary>
        /// Because this is a list, one request can carry several slips that share the same payer,
        /// interest, fine and discount settings. It is null until it is set.
        /// </summary>
        public List<DadosIndividuaisBoleto> dados_individuais_boleto { get; set; }
    }

    /// <summary>
    /// Holds a kind code and two separate document fields, one for an individual and one for a
    /// company. Both are strings, so leading zeros are kept.
    /// </summary>
    class TipoPessoa
    {
        public string codigo_tipo_pessoa { get; set; }
        public string numero_cadastro_pessoa_fisica { get; set; }
        public string numero_cadastro_nacional_pessoa_juridica { get; set; }
    }

    /// <summary>
    /// Shared by the beneficiary, the payer and the guarantor. numero_CEP is a string, so a postal
    /// code that starts with zero keeps all of its digits.
    /// </summary>
    class Endereco
    {
        public string nome_logradouro { get; set; }
        public string nome_bairro { get; set; }
        public string nome_cidade { get; set; }
        public string sigla_UF { get; set; }
        public string numero_CEP { get; set; }
    }

    /// <summary>
    /// Used by both Pagador and SacadorAvalista, and each pairs it with its own Endereco.
    /// </summary>
    class Pessoa
    {
        public string nome_pessoa { get; set; }
        public string nome_fantasia { get; set; }
        public TipoPessoa tipo_pessoa { get; set; }
    }

    class Pagador
    {
        public Pessoa pessoa { get; set; }
        public Endereco endereco { get; set; }
    }

    class SacadorAvalista
    {
        public Pessoa pessoa { get; set; }
        public Endereco endereco { get; set; }
        public bool exclusao_sacador_avalista { get; set; }
    }

    /// <summary>
    /// Protesto and Negativacao each pair an on/off flag with an int day count; no range is checked
    /// here.
    /// </summary>
    class Protesto
    {
        public bool protesto { get; set; }
        public int quantidade_dias_protesto { get; set; }
    }

    class Negativacao
    {
        public bool negativacao { get; set; }
        public int quantidade_dias_negativacao { get; set; }
    }

    /// <summary>
    /// Holds both a fixed amount and a percentage as strings, beside a type code, a day count and a
    /// date string. Nothing here links them, so the filling code sets the values that match the
    /// code.
    /// </summary>
    class Juros
    {
        public string codigo_tipo_juros { get; set; }
        public int quantidade_dias_juros { get; set; }
        public string valor_juros { get; set; }
        public string percentual_juros { get; set; }
        public string data_juros { get; set; }
    }

    /// <summary>
    /// Has the same shape as Juros but no date: a type code, a day count, and an amount or
    /// percentage as strings.
    /// </summary>
    class Multa
    {
        public string codigo_tipo_multa { get; set; }
        public int quantidade_dias_multa { get; set; }
        public string valor_multa { get; set; }
        public string percentual_multa { get; set; }
    }

    /// <summary>
    /// One type code covers the whole list, so every entry in descontos shares it. Each entry
    /// carries its own day count, value, percentage and date.
    /// </summary>
    class Desconto
    {
        public string codigo_tipo_desconto { get; set; }
        public List<Descontos> descontos { get; set; }
    }

    class Descontos
    {
        public int quantidade_dias_desconto { get; set; }
        public string valor_desconto { get; set; }
        public string percentual_desconto { get; set; }
        public string data_desconto { get; set; }
    }

    class RecebimentoDivergente
    {
        public string codigo_tipo_autorizacao { get; set; }
    }

    /// <summary>
    /// Describes one slip of the request, with its own our-number, due date, amount and your-number
    /// text. The digitable line and bar code also sit here as strings.
    /// </summary>
    class DadosIndividuaisBoleto
    {
        public string numero_nosso_numero { get; set; }
        public string data_vencimento { get; set; }
        public string valor_titulo { get; set; }
        public string texto_seu_numero { get; set; }
        public string numero_linha_digitavel { get; set; }
        public string codigo_barras { get; set; }
    }
}
