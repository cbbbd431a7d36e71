/*
 * Plain data holder for one returned occurrence of a billed slip: its return type and description,
 * number, our-number, due, occurrence, credit and fee dates, and the fee, paid, received,
 * interest, fine and discount amounts.
 */
using Jalritor.Boleto.Cobranca.UtilBoleto;
using System;

namespace Jalritor.Boleto.Cobranca.Entidade
{
	public class Retorno
	{
		public TipoRetorno TipoRetorno { get; set; }
		public string TipoRetornoDescricao { get; set; }
		public string Numero { get; set; }
		public string NossoNumero { get; set; }
		public DateTime DataVencimento { get; set; }
		/// <summary>
		/// The only nullable date, so a missing occurrence date stays null rather than
		/// DateTime.MinValue.
		/// </summary>
		public DateTime? DataOcorrencia { get; set; }		
		public DateTime DataCredito { get; set; }
		public DateTime DataTarifa { get; set; }
		public decimal ValorTarifa { get; set; }
		public decimal ValorPago { get; set; }
		public decimal ValorRecebido { get; set; }
		public decimal ValorJuros { get; set; }
		public decimal ValorMulta { get; set; }
		public decimal ValorDesconto { get; set; }
		public int IntermediadorPagamentoIDTransacao { get; set; }
		public Retorno()
		{
		}
	}
}
