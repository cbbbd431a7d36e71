/*
 * OAuth-style token reply holding access_token and its expires_in value.
 */
namespace Jalritor.Integracoes.Bancos.Sicredi.APICobranca.Model
{
	class AutenticacaoResponse
	{
		public string access_token { get; set; }
		public int expires_in { get; set; }
	}
}
