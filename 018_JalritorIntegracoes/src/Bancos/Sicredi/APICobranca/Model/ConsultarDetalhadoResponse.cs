/*
 * Detail of one boleto from GET /boletos; Consultar reads pagador.nome, dataVencimento and
 * situacao.
 */
namespace Jalritor.Integracoes.Bancos.Sicredi.APICobranca.Model
{
	class ConsultarDetalhadoResponse
	{
        public Pagador pagador { get; set; }
        public string dataVencimento { get; set; }
        public string situacao { get; set; }
        public string dataPagamento { get; set; }
    }
}
