/*
 * Detail lookup result; Consultar reads only pagador.nome and situacaoBoleto from it.
 */
namespace Jalritor.Integracoes.Bancos.Sicoob.Model
{
	class ConsultarBoletoDetalhadoResponse
	{
		public ResultadoConsultaBoletoDetalhado resultado { get; set; }
	}

	class ResultadoConsultaBoletoDetalhado
	{
		public Pagador pagador { get; set; }
		public string situacaoBoleto { get; set; }
	}
}
