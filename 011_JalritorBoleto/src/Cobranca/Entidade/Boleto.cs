using Jalritor.Util;
using System;

namespace Jalritor.Boleto.Cobranca.Entidade
{
	/// <summary>
	/// Data for one issued payment slip: bank account, amounts, protest settings, payment
	/// intermediary, issuer, payer and guarantor.
	/// </summary>
	public class Boleto
	{
		public Boleto()
		{

			// New slips default to protest enabled.
			Protesto = true;
		}
		public int Cod { get; set; }
		public int NumeroBanco { get; set; }
		public string DigitoBanco { get; set; }
		public string Agencia { get; set; }
		public string DigitoAgencia { get; set; }
		public string Conta { get; set; }
		public string DigitoConta { get; set; }
		public string CodigoCedente { get; set; }
		public string Posto { get; set; }
		public string Convenio { get; set; }
		public string Carteira { get; set; }
		public int CodigoCarteira { get; set; }
		public UtilBoleto.Emitente Emitente { get; set; }
		public string NumeroDocumento { get; set; }
		public DateTime DataDocumento { get; set; }
		public DateTime DataVencimento { get; set; }
		public decimal Valor { get; set; }
		public bool Protesto { get; set; }
		// códigos abaixo :
		//1	Protestar Dias Úteis
		//2	Protestar Dias Corridos
		//3	Não Protestar
		//7	Negativar Dias Úteis
		//8	Negativar Dias Corridos
		//9	Cancelamento Protesto Automático
		public int CodigoProtesto { get; set; }
		/// <summary>
		/// Used together with CodigoProtesto; its meaning depends on the code chosen above.
		/// </summary>
		public int NumeroDiasProtesto { get; set; }
		public int CodigoJurosMora { get; set; }
		public decimal JurosMora { get; set; }
		public int CodigoDesconto { get; set; }
		public decimal Desconto { get; set; }
		public decimal Multa { get; set; }
		public string Aceite { get; set; }
		public decimal ValorAbatimento { get; set; }
		public string ParametroMovimento { get; set; }
		public string Cooperativa { get; set; }
		public string VersaoLayout { get; set; }
		public string NossoNumero { get; set; }
		public string LinhaDigitavel { get; set; }
		public string CodigoBarras { get; set; }
		public string Mensagem { get; set; }

		#region "---------- Intermediador Pagamento ----------" 

		/// <summary>
		/// The intermediary fields below only matter when a payment intermediary handles the slip.
		/// </summary>
		public UtilBoleto.IntermediadorPagamento IntermediadorPagamento { get; set; }

        /// <summary>
        /// Campo que guarda o Código do Cliente no PagDigi Retorna NULL caso o Intermediador de pagamento não seja o PagDigi
        /// </summary>
        public int? CodigoClientePulsarPay { get; set; }

        public int? CodClienteEmpresaPulsarPay { get; set; }

		/// <summary>
		/// Guarda a data da última integração do cliente com o PagDigi, caso não tenha integração retorna NULL
		/// </summary>
		public DateTime? DataUltimaIntegracaoPulsarPay { get; set; }

		/// <summary>
		/// Tells whether the client is integrated, while DataUltimaIntegracaoPulsarPay keeps the
		/// time of the last integration.
		/// </summary>
		public bool ClienteIntegradoPulsarPay { get; set; }

        public int IntermediadorPagamentoIDBoleto { get; set; }
		public string IntermediadorPagamentoLinkBoleto { get; set; }
		public string IntermediadorPagamentoToken { get; set; }
		public string IntermediadorPagamentoTokenAPI { get; set; }
		public string IntermediadorPagamentoSenha { get; set; }

		/// <summary>
		/// Usar essa propriedade para mandar o ID da Wallet da Pagari 
		/// </summary>
		public int IntermediadorPagamentoIDCarteira { get; set; }
		/// <summary>
		/// Usar essa propriedade para indicar o ambiente que será utilizado para integração da Pagari  [true] sandbox  [false] Prod 
		/// </summary>
		public bool IntermediadorPagamentoTipoAmbiente { get; set; }

        #endregion

        #region "Emitente"

        public string Emi_RazaoSocial { get; set; }
		public string Emi_CNPJ { get; set; }
		public string Emi_Cidade { get; set; }
		public string Emi_Estado { get; set; }
		public string Emi_Endereco { get; set; }
		public string Emi_Numero { get; set; }
		public string Emi_Complemento { get; set; }
		public string Emi_Bairro { get; set; }
		public string Emi_CEP { get; set; }
		#endregion

		#region "Sacado"

		public int Cli_Cod { get; set; }
		public string Cli_NomeRazaoSocial { get; set; }
		public string Cli_CPFCNPJ { get; set; }
		/// <summary>
		/// A bool, so person type here has only two values.
		/// </summary>
		public bool Cli_TipoPessoa { get; set; }
		public string Cli_Cidade { get; set; }
		public int Cli_CodCidadeIBGE { get; set; }
		public DateTime Cli_DataNascimento { get; set; }
		public DateTime Cli_DataUltimaAlteracao { get; set; }
		public string Cli_Email { get; set; }
		public string Cli_Estado { get; set; }
		public string Cli_Endereco { get; set; }
		public string Cli_Numero { get; set; }
		public string Cli_Complemento { get; set; }
		public string Cli_Bairro { get; set; }
		public string Cli_CEP { get; set; }
		public string Cli_Telefone { get; set; }
		#endregion

		#region "Avalista"

		public string Aval_NomeRazaoSocial { get; set; }
		public string Aval_CPFCNPJ { get; set; }
		public string Aval_Endereco { get; set; }
		public string Aval_Numero { get; set; }
		public string Aval_Cidade { get; set; }
		public string Aval_Estado { get; set; }

		#endregion

		/// <summary>
		/// Holds the message returned for this slip.
		/// </summary>
		public string MensagemRetorno { get; set; }
	}
}
