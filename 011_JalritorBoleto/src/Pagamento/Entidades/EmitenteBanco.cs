using System;

namespace Jalritor.Boleto.Pagamento.Entidades
{
	/// <summary>
	/// Issuing company and its bank account, the data that fills the header and payer fields of the
	/// payment file.
	/// </summary>
	public class EmitenteBanco
	{
		public EmitenteBanco()
		{
		}
		/// <summary>
		/// USADO NA BASE E TRATADO EM "Emi_RazaoSocial" QUE RETORNA SEM O CARACTER '&' 
		/// </summary>
		public string Emi_RazaoSocial_ { get; set; }
		/// <summary>
		/// The getter strips '&amp;' from the stored value and throws if it was never set. The same
		/// holds for the address, complement and district.
		/// </summary>
		public string Emi_RazaoSocial
		{
			get { return Emi_RazaoSocial_.Replace("&", ""); }
			set { Emi_RazaoSocial_ = value; }
		}

		/// <summary>
		/// Eleven characters or fewer is written as a CPF, and more as a CNPJ, so this must hold
		/// digits only with no punctuation.
		/// </summary>
		public string Emi_CNPJ { get; set; }
		public string Emi_Cidade { get; set; }
		public string Emi_Estado { get; set; }
		/// <summary>
		/// USADO NA BASE E TRATADO EM "Emi_Endereco" QUE RETORNA SEM O CARACTER '&' 
		/// </summary>
		public string Emi_Endereco_ { get; set; }
		public string Emi_Endereco
		{
			get { return Emi_Endereco_.Replace("&", ""); }
			set { Emi_Endereco_ = value; }
		}

		public string Emi_Numero { get; set; }
		/// <summary>
		/// USADO NA BASE E TRATADO EM "Emi_Complemento" QUE RETORNA SEM O CARACTER '&' 
		/// </summary>
		public string Emi_Complemento_ { get; set; }
		public string Emi_Complemento
		{
			get { return Emi_Complemento_.Replace("&", ""); }
			set { Emi_Complemento_ = value; }
		}

		/// <summary>
		/// USADO NA BASE E TRATADO EM "Emi_Bairro" QUE RETORNA SEM O CARACTER '&' 
		/// </summary>
		public string Emi_Bairro_ { get; set; }
		public string Emi_Bairro
		{
			get { return Emi_Bairro_.Replace("&", ""); }
			set { Emi_Bairro_ = value; }
		}
		public string Emi_CEP { get; set; }

		public int NumeroBanco { get; set; }
		public string Agencia { get; set; }
		public string DigitoAgencia { get; set; }
		public string Conta { get; set; }
		public string DigitoConta { get; set; }
		public string Convenio { get; set; }
	}
}
