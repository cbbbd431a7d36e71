/*
 * Carries the paying company's identity, address and bank account data that the remittance layout
 * writes into headers and segments. Name and address getters strip ampersands from the stored
 * text. Two computed properties pick either an intermediary's bank number and account or the
 * company's own, for use in file names.
 */
using Jalritor.Boleto;
using System;

namespace Jalritor.Boleto.Pagamento.Entidades
{
    public class MV_EmitenteBanco
    {
        private string _emi_RazaoSocial { get; set; }
        /// <summary>
        /// Each &amp; is removed when the value is read, not when it is stored, so the stored text
        /// keeps it. The value must be assigned before it is read, because Replace is called on the
        /// stored string. The same holds for the address, complement and neighbourhood below.
        /// </summary>
        public string Emi_RazaoSocial { get { return _emi_RazaoSocial.Replace("&", ""); } set { _emi_RazaoSocial = value; } }
        public string Emi_CNPJ { get; set; }
        public string Emi_Cidade { get; set; }
        public string Emi_Estado { get; set; }
        private string _emi_Endereco { get; set; }
        public string Emi_Endereco { get { return _emi_Endereco.Replace("&", ""); } set { _emi_Endereco = value; } }
        public string Emi_Numero { get; set; }
        private string _emi_Complemento { get; set; }
        public string Emi_Complemento { get { return _emi_Complemento.Replace("&", ""); } set { _emi_Complemento = value; } }
        private string _emi_Bairro { get; set; }
        public string Emi_Bairro { get { return _emi_Bairro.Replace("&", ""); } set { _emi_Bairro = value; } }
        public string Emi_CEP { get; set; }
        public int NumeroBanco { get; set; }
        public string Agencia { get; set; }
        public string DigitoAgencia { get; set; }
        public string Conta { get; set; }
        public string DigitoConta { get; set; }
        public string Convenio { get; set; }
        public string CodigoInstrucaoMovimentoPagamento { get; set; }

        public string IntermediadorContaCedenteNomenclatura { get; set; }

        public int IntermediadorNumeroBancoNomenclatura { get; set; }

        /// <summary>
        /// Zero means no intermediary. For example, IntermediadorNumeroBancoNomenclatura 0 with
        /// NumeroBanco 41 gives 41, and any non-zero intermediary number is used instead.
        /// </summary>
        public int NumeroBancoNomenclaturaFinnet { get { return IntermediadorNumeroBancoNomenclatura == 0 ? NumeroBanco : IntermediadorNumeroBancoNomenclatura; } }
        /// <summary>
        /// A blank or whitespace intermediary account falls back to Conta followed by DigitoConta.
        /// For example, 12345 and 6 give 123456.
        /// </summary>
        public string ContaCedenteNomenclaturaFinnet { get { return string.IsNullOrWhiteSpace(IntermediadorContaCedenteNomenclatura) ? Conta + DigitoConta : IntermediadorContaCedenteNomenclatura; } }

    }
}
