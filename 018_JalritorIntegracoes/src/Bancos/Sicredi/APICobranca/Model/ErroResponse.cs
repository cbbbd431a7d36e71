/*
 * Two error body shapes: ErroResponse, read by AjustaMensagemErro, and ErroResponseBoleto, whose
 * message feeds AjustaMensagemErroBoleto.
 */
namespace Jalritor.Integracoes.Bancos.Sicredi.APICobranca.Model
{
	public class ErroResponse
	{
		public string error_description { get; set; }
		public string error { get; set; }
		public string requestId { get; set; }
	}
    public class ErroResponseBoleto
    {
        public string error { get; set; }
        public string message { get; set; }
        public string requestId { get; set; }
    }
}
