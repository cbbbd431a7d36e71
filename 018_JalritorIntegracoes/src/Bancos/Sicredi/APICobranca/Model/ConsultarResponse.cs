/*
 * Shape of the settled-boleto list returned by /boletos/liquidados/dia.
 */
using System.Collections.Generic;

namespace Jalritor.Integracoes.Bancos.Sicredi.APICobranca.Model
{
	class ConsultaResponse
	{
		public List<Itens> items { get; set; }
	}

	/// <summary>
	/// One settled boleto. Consultar copies these amounts unchanged and converts nossoNumero and
	/// dataPagamento through ConversorHelper.
	/// </summary>
	class Itens
	{
		public string nossoNumero { get; set; }
		public string seuNumero { get; set; }
		public decimal valor { get; set; }
        public decimal valorLiquidado { get; set; }
        public string dataPagamento { get; set; }
        public decimal jurosLiquido { get; set; }
        public decimal multaLiquida { get; set; }
        public decimal descontoLiquido { get; set; }
    }
}
