/*
 * One printable GNRE slip row, bound by name to the report's dataset: taxpayer and recipient
 * identity, payment dates, bar code, typeable line, revenue code, control number, origin document,
 * period, and the principal, monetary update, interest, penalty and total amounts.
 */
using System;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.GuiaRecolhimento.Impressao.ModelView
{
    public class MV_ImpressaoGNRE
    { 
        public string RazaoSocialContribuinte { get; set; }
        public string CNPJContribuinte { get; set; }
        public string EnderecoContribuinte { get; set; }
        public string MunicipioContribuinte { get; set; }
        public string UFContribuinte { get; set; }
        public string CEPContribuinte { get; set; }
        public string Produto { get; set; }
        public string CPFCNPJDestinatiario { get; set; }
        public string MunicipioDestinatario { get; set; }
        public string InformacaoesComplementares { get; set; }

        public DateTime DataLimitePagamento { get; set; }
        /// <summary>
        /// Gerar fills this with base64 PNG text of the bar-code image, not with the digits.
        /// </summary>
        public string CodigoBarras { get; set; }
        /// <summary>
        /// Gerar fills this with a typeable line split into space-separated blocks when it has 48
        /// characters.
        /// </summary>
        public string LinhaDigitavel { get; set; }
        public string UFFavorecida { get; set; }
        public string CodigoReceita { get; set; }
        public string NumeroControle { get; set; }
        public DateTime DataVencimento { get; set; }
        public string NumeroDocumentoOrigem { get; set; }
        public string PeriodoReferencia { get; set; }
        public string Parcela { get; set; }
        public decimal ValorPrincipal { get; set; }
        public decimal AtualizacaoMonetaria { get; set; }
        public decimal Juros { get; set; }
        public decimal Multa { get; set; }
        public decimal TotalRecolher { get; set; }
    }
}
