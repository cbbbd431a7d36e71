/*
 * Holds the status, situation, CPF and final-consumer flag that TratarDadosPedidoDelivery derives
 * for RetornaPedido.
 */
using Jalritor.Integracoes.ECommerces.Entidades;

namespace Jalritor.Integracoes.ECommercesConversorEntidades.Entidades
{
	internal class DadosTratamento
	{
		public TipoStatus TipoStatus { get; set; }

		public TipoSituacao TipoSituacao { get; set; }

		public string ClienteCpf { get; set; }

		public bool CpfConsumidorFinal { get; set; }
	}
}
