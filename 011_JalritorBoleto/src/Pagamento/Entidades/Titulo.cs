using System;

namespace Jalritor.Boleto.Pagamento.Entidades
{
	/// <summary>
	/// A supplier bill to pay. It carries the barcode, whose first three digits pick the batch, and
	/// the amounts written in cents.
	/// </summary>
	public class Titulo
	{
		public int Cod { get; set; }

		/// <summary>
		/// No segmento "J" o campo "Número Documento" usado no CNAB, para extrair o número do banco e gerar arquivo específico..
		/// </summary>
		public string NumeroSequencia { get; set; }
		public string CodigoBarras { get; set; }
		/// <summary>
		/// USADO NA BASE E TRATADO EM "FornecedorNome" QUE RETORNA SEM O CARACTER '&' 
		/// </summary>
		public string FornecedorNome_ { get; set; }
		public string FornecedorNome
		{
			get { return FornecedorNome_.Replace("&", ""); }
			set { FornecedorNome_ = value; }
		}

		/// <summary>
		/// Same length rule as the issuer's: eleven characters or fewer is written as a CPF.
		/// </summary>
		public string FornecedorCNPJCPF { get; set; }
		public DateTime DataVencimento { get; set; }
		public DateTime DataEmissao { get; set; }
		public decimal ValorTitulo { get; set; }
		public decimal ValorDesconto { get; set; }
		public decimal ValorAcrescimo { get; set; }
		public DateTime DataPagamento { get; set; }
		public decimal ValorPagamento { get; set; }
		public Titulo()
		{
		}
	}
}
