/*
 * Request body types for boleto creation, serialized by Boleto.Gerar with nulls ignored, so any
 * property left unset never reaches the API.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Sicredi.APICobranca.Model
{
    /// <summary>
    /// Payer block. Boleto.Pagador sets every field except email when Cliente.Email is null.
    /// </summary>
    class Pagador
    {
        public string tipoPessoa { get; set; }
        public string documento { get; set; }
        public string nome { get; set; }
        public string endereco { get; set; }
        public string cidade { get; set; }
        public string uf { get; set; }
        public string cep { get; set; }
        public string telefone { get; set; }
        public string email { get; set; }
    }

    /// <summary>
    /// Nullable numbers and null strings mark optional fields, and Gerar sets only what the
    /// internal boleto calls for. valor is a plain double and so is always sent. Gerar never sets
    /// nossoNumero, validadeAposVencimento, the second and third discount slots, informativo or
    /// mensagem.
    /// </summary>
    class Boleto
    {
        public string tipoCobranca { get; set; }
        public string codigoBeneficiario { get; set; }
        public Pagador pagador { get; set; }
        public BeneficiarioFinal beneficiarioFinal { get; set; }
        public string especieDocumento { get; set; }
        public string nossoNumero { get; set; }
        public string seuNumero { get; set; }
        public string dataVencimento { get; set; }
        public int? diasProtestoAuto { get; set; }
        public int? diasNegativacaoAuto { get; set; }
        public int? validadeAposVencimento { get; set; }
        public double valor { get; set; }
        public string tipoDesconto { get; set; }
        public double? valorDesconto1 { get; set; }
        public string dataDesconto1 { get; set; }
        public double? valorDesconto2 { get; set; }
        public string dataDesconto2 { get; set; }
        public double? valorDesconto3 { get; set; }
        public string dataDesconto3 { get; set; }
        public double? descontoAntecipado { get; set; }
        public string tipoJuros { get; set; }
        public double? juros { get; set; }
        public double? multa { get; set; }
        public double? abatimento { get; set; }
        public List<string> informativo { get; set; }
        public List<string> mensagem { get; set; }
    }
}
